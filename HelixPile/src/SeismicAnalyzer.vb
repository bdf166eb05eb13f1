Imports System.Xml
Imports System.Threading

''' <summary>
''' Runs the bridge model's static, modal and ground-motion analyses by writing Tcl scripts into a
''' working folder, starting a batch file there and waiting for it to exit. Most entry points follow
''' one order: Model writes the model script, a Tcl* method writes the analysis script, and
''' RunOpenSeesAnalysis executes it. The Tcl* methods call into Model while the script file is still
''' open, between the lines they print themselves. Ground-motion records are copied into the folder
''' under record-id names, cut to a window by AriaIntensity, split into two components by editGM and
''' written back by writeNGA. The stochastic and sampling paths repeat this for the buckets in
''' Selection, and the parallel sampler writes one script per record and then shares the runs among
''' thread-pool workers.
''' </summary>
Friend Class SeismicAnalyzer

    ''' <summary>
    ''' Shared by every analysis path. Model scripts, recorders, exports and result import all go
    ''' through this one instance, so its state carries over between calls.
    ''' </summary>
    Public Model As New BridgeModel
    ''' <summary>
    ''' Used only by runTimeHistory. Its FileName chooses the source file to copy, and the object
    ''' itself is passed to TclEarthquakeAnalysis for dt and scale.
    ''' </summary>
    Public GroundMotion As New HelixPile.groundMotion
    ''' <summary>
    ''' runTimeHistory passes this as the angle argument of editGM, so it sets the cosine and sine
    ''' factors of the two written components.
    ''' </summary>
    Public Scale As Double
    ''' <summary>
    ''' Both Latin hypercube methods overwrite this from Selection.NumberofGMsPerPga.
    ''' ImportProbabilisticData then uses it to size its list, so a sampling run should come before
    ''' an import.
    ''' </summary>
    Public RecordsPerPga As Integer = BinaryResources.GetInt(21) 'Set default value
    ''' <summary>
    ''' Provides GMbuckets, each holding a GMlist of records, plus the PgaIntervals and per-PGA
    ''' count that drive the stochastic, sampling and import loops.
    ''' </summary>
    Public Selection As New HelixPile.GMselection

    ''' <summary>
    ''' Order matters: the model script, then the static script, then the run. Model.import comes
    ''' last and reads the folder only after RunOpenSeesAnalysis has waited for the process to exit.
    ''' </summary>
    Public Sub PerformStaticAnalysis(ByRef pileIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef folder As String)
        Model.TclModelCreationNEW(pileIndex, section, stageIndex, soilLayers, folder, BinaryResources.GetInt(1) <> 0)
        TCLStaticAnalysis(folder, BinaryResources.GetInt(1))
        RunOpenSeesAnalysis(folder, BinaryResources.GetInt(1))
        Model.import(folder, BinaryResources.GetInt(1), pileIndex, BinaryResources.GetInt(1))
    End Sub

    ''' <summary>
    ''' Opens the script in Output mode, so any earlier TCLStaticAnalysis.tcl in the folder is
    ''' replaced. Every PrintLine here and in the Model calls made before FileClose targets the same
    ''' resource file number.
    ''' </summary>
    Public Sub TCLStaticAnalysis(ByRef folder As String, ByRef recorderId As Integer)

        ' The folder string is concatenated with no separator added, so callers must pass it with
        ' a trailing path separator.
        FileOpen(BinaryResources.GetInt(0), folder & TextDecoder.Decode("TCLStaticAnalysis.tcl", 57626), OpenMode.Output)

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 60068)) 'Removing possible existing analysis

        ' Pre-analysis recorders for recorderId go in ahead of the gravity stage, so they record
        ' during it.
        Model.preTCLRecorders(recorderId)

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 60154)) 'Removing possible existing analysis

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source gravity_settings.tcl", 57752))

        ' Gravity loads are added after gravity_settings.tcl has been sourced, which the lines
        ' just printed require.
        Model.TclGravityLoads(BinaryResources.GetInt(1))

        ' After the gravity stage, recorders are removed and the analysis wiped. This keeps
        ' gravity-stage recorders from running on into the pattern and constraints below.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 62847))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis;", 58196))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipe all;", 58053))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57697))

        ' Opens a Plain pattern with a fixed tag. The closing brace comes two prints later, so
        ' anything added to the pattern must go between these prints.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("pattern Plain 666 Linear {", 63481))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60371))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("}", 62777))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("constraints Transformation", 58290))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62402))

        ' Post-analysis recorders are written last, after the constraints line and just before the
        ' file closes.
        Model.TCLpostRecorders(recorderId)

        ' Must use the same file number as FileOpen; otherwise the script stays open and the next
        ' FileOpen on that number fails.
        FileClose(BinaryResources.GetInt(0))


    End Sub

    ''' <summary>
    ''' The untyped parameters are passed straight through. Unlike the static path, nothing is
    ''' imported after the run.
    ''' </summary>
    Public Sub PerformModalAnalysis(folder, recorderId)

        Model.TclModelCreation(folder, BinaryResources.GetInt(0) <> 0)

        TCLModalAnalysis(folder, recorderId)

        RunOpenSeesAnalysis(folder, BinaryResources.GetInt(1))

    End Sub

    ''' <summary>
    ''' AnalysisReport.modalAnalysis is called while TCLModalAnalysis.tcl is open and before the
    ''' Model modal recorders, so its output precedes them in call order.
    ''' </summary>
    Public Sub TCLModalAnalysis(ByRef folder As String, ByRef recorderId As Integer)

        FileOpen(BinaryResources.GetInt(0), folder & TextDecoder.Decode("TCLModalAnalysis.tcl", 61168), OpenMode.Output)

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 60865))

        AnalysisReport.modalAnalysis(recorderId)
        Model.TCLmodalRecorders(recorderId)

        FileClose(BinaryResources.GetInt(0))

    End Sub

    ''' <summary>
    ''' The single-record path copies GroundMotion.FileName from sourceFolder into the working
    ''' folder under a record-id name. It then trims and splits it with editGM using Scale, writes
    ''' the script and runs it.
    ''' </summary>
    Public Sub runTimeHistory(folder, sourceFolder)

        Model.TclModelCreation(folder, BinaryResources.GetInt(1) <> 0)

        GetGMsFilename(sourceFolder, GroundMotion.FileName, BinaryResources.GetInt(1), folder)

        ' numSteps is the number of samples editGM kept after trimming. TclEarthquakeAnalysis
        ' multiplies it by dt to get the eqNumSteps value.
        Dim numSteps = editGM(BinaryResources.GetInt(1), folder, Scale, BinaryResources.GetInt(1) <> 0)

        TclEarthquakeAnalysis(folder, GroundMotion, numSteps, BinaryResources.GetInt(1), BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)

        RunOpenSeesAnalysis(folder, BinaryResources.GetInt(1))

    End Sub

    ''' <summary>
    ''' The model script is created once, and then each record of each bucket is copied, scripted
    ''' and run in turn. No editGM step runs here, so each record's own N becomes the step count.
    ''' </summary>
    Public Sub PerformStochasticAnalysis(folder, gmFolder)

        Model.TclModelCreation(folder, BinaryResources.GetInt(1) <> 0)

        ' Loop bounds are the collection count minus a resource value, the same pattern as every
        ' other loop over buckets and records.
        For i = 0 To Me.Selection.GMbuckets.Count - BinaryResources.GetInt(0)
            For ii = 0 To Me.Selection.GMbuckets(i).GMlist.Count - BinaryResources.GetInt(0)

                'Copy GM

                GetGMs(gmFolder, Me.Selection.GMbuckets(i).GMlist(ii).getName, Me.Selection.GMbuckets(i).GMlist(ii).id, folder)

                'Edit and convert GM 

                TclEarthquakeAnalysis(folder, Me.Selection.GMbuckets(i).GMlist(ii), Me.Selection.GMbuckets(i).GMlist(ii).N, Me.Selection.GMbuckets(i).GMlist(ii).id, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                'Run opensees

                RunOpenSeesAnalysis(folder, Me.Selection.GMbuckets(i).GMlist(ii).id)

            Next ii
        Next i

    End Sub

    ''' <summary>
    ''' Runs two passes over the same buckets and records. Every model script is created in the
    ''' first pass, and the second pass copies, scripts and runs one record at a time, waiting for
    ''' each process.
    ''' </summary>
    Public Sub PerformStochasticAnalysisParallel(folder, gmFolder)


        Dim modelIndex As Integer = BinaryResources.GetInt(1)

        For i = 0 To Me.Selection.GMbuckets.Count - BinaryResources.GetInt(0)
            For ii = 0 To Me.Selection.GMbuckets(i).GMlist.Count - BinaryResources.GetInt(0)

                Model.TclModelCreationParallel(folder, modelIndex, BinaryResources.GetInt(1) <> 0)

            Next ii
        Next i

        For i = 0 To Me.Selection.GMbuckets.Count - BinaryResources.GetInt(0)
            For ii = 0 To Me.Selection.GMbuckets(i).GMlist.Count - BinaryResources.GetInt(0)

                'Copy GM

                GetGMs(gmFolder, Me.Selection.GMbuckets(i).GMlist(ii).getName, Me.Selection.GMbuckets(i).GMlist(ii).id, folder)

                'Edit and convert GM 


                TclEarthquakeAnalysis(folder, Me.Selection.GMbuckets(i).GMlist(ii), Me.Selection.GMbuckets(i).GMlist(ii).N, Me.Selection.GMbuckets(i).GMlist(ii).id, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)


                'Run opensees

                RunOpenSeesAnalysis(folder, Me.Selection.GMbuckets(i).GMlist(ii).id)

            Next ii
        Next i

    End Sub

    ''' <summary>
    ''' The first phase writes, for every bucket and sample slot, a model, a trimmed record and a
    ''' per-record script. The second phase spreads the script runs over thread-pool workers and
    ''' blocks until the last one finishes.
    ''' </summary>
    Public Sub LatinHypercubeSamplingParallel(folder, gmFolder)

        ' The count is stored on the instance so that ImportProbabilisticData later sizes its list
        ' with the same number of records per PGA.
        Me.RecordsPerPga = Me.Selection.NumberofGMsPerPga 'Default number

        Dim n As Integer = Me.RecordsPerPga

        For i = 0 To Me.Selection.GMbuckets.Count - BinaryResources.GetInt(0)
            ' A fresh set of n samples is drawn for each bucket, and entry ii is used for slot ii
            ' below.
            Dim lhs = LatinHypercubeSampler.LHSUniformDistribution(n, BinaryResources.GetInt(1), BinaryResources.GetDouble(397))
            ' Maps each of the n slots to an index in this bucket's GMlist, cycling through the
            ' list when n is larger than the number of records.
            Dim repeatedEQsMat = repeatedEQs(n, Me.Selection.GMbuckets(i))
            For ii = 0 To n - BinaryResources.GetInt(0)

                ' Ids are global across buckets. With n = 10, bucket 2 slot 3 gets id 23, so its
                ' files and script never collide with another bucket's.
                Model.TclModelCreationParallel(folder, i * n + ii, BinaryResources.GetInt(1) <> 0)

                'Copy GM

                GetGMs(gmFolder, Me.Selection.GMbuckets(i).GMlist(repeatedEQsMat(ii)).getName, i * n + ii, folder)

                'Edit and convert GM 

                Dim numSteps = editGM(i * n + ii, folder, lhs(ii), BinaryResources.GetInt(0) <> 0)

                ' The script name carries the id, so every slot keeps its own file for the workers
                ' to run later.
                TclEarthquakeAnalysisParallel(folder, Me.Selection.GMbuckets(i).GMlist(repeatedEQsMat(ii)), numSteps, i * n + ii, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)

            Next ii
        Next i

        ' lineNum bounds the ids the workers cover: the bucket count times n, adjusted by a
        ' resource value.
        Dim lineNum As Integer = Me.Selection.GMbuckets.Count * n + BinaryResources.GetInt(0)

        Dim processorCount As Integer = System.Environment.ProcessorCount

        ' Integer division gives each worker an equal block, for example 50 ids over 8 processors
        ' gives 6 each. The last worker's block stretches to lineNum, so the 2 ids left by the
        ' division are not dropped.
        Dim intCount As Integer = lineNum \ processorCount

        ' Counts the workers still running. Each queued item decrements it once, and the one that
        ' reaches zero releases the main thread.
        Dim completedThreads As Integer = processorCount

        ' Create a ManualResetEvent to signal work completion (to the main thread)
        Using mre As New ManualResetEvent(BinaryResources.GetInt(1) <> 0)

            ' Loop to queue up the processorCount worker items
            For i = 0 To processorCount - BinaryResources.GetInt(0)

                ' i1 and i2 are declared inside the loop body, so each lambda captures its own
                ' pair rather than the loop variable.
                Dim i1 As Integer = i * intCount
                ' The last-worker test uses the same bound as the For loop, so exactly the final
                ' queued item receives the extended range.
                Dim i2 As Integer = If(i = processorCount - BinaryResources.GetInt(0), lineNum, i1 + intCount)

                ' Queue the worker item.
                ThreadPool.QueueUserWorkItem(Sub()
                                                 For j = i1 To i2 - BinaryResources.GetInt(0)
                                                     ' Each worker runs its ids one after another, since
                                                     ' every call blocks until its process exits.
                                                     RunOpenSeesAnalysisParallel(folder, j)
                                                 Next j
                                                 ' Interlocked.Decrement keeps the count correct when
                                                 ' workers finish at the same moment. Only the worker
                                                 ' that brings it to zero calls Set.
                                                 If Interlocked.Decrement(completedThreads) = 0 Then
                                                     mre.Set()
                                                 End If
                                             End Sub)

            Next

            ' Blocks until the last worker has set the event. The Using block disposes the event
            ' only after that Set has released this wait.
            mre.WaitOne()

        End Using

    End Sub

    ''' <summary>
    ''' The sequential sampler builds the model once per bucket, then copies, edits, scripts and
    ''' runs each slot in turn.
    ''' </summary>
    Public Sub LatinHypercubeSampling(folder, gmFolder)

        Me.RecordsPerPga = Me.Selection.NumberofGMsPerPga 'Default number

        Dim n As Integer = Me.RecordsPerPga

        For i = 0 To Me.Selection.GMbuckets.Count - BinaryResources.GetInt(0)
            Dim lhs = LatinHypercubeSampler.LHSUniformDistribution(n, BinaryResources.GetInt(1), BinaryResources.GetDouble(397))
            Dim repeatedEQsMat = repeatedEQs(n, Me.Selection.GMbuckets(i))
            Model.TclModelCreation(folder, BinaryResources.GetInt(1) <> 0)
            For ii = 0 To n - BinaryResources.GetInt(0)

                'Copy GM

                GetGMs(gmFolder, Me.Selection.GMbuckets(i).GMlist(repeatedEQsMat(ii)).getName, i * n + ii, folder)

                'Edit and convert GM 

                Dim numSteps = editGM(i * n + ii, folder, lhs(ii), BinaryResources.GetInt(0) <> 0)

                ' Every slot writes the same TclEarthquakeAnalysis.tcl. The run on the next line
                ' must finish before the next iteration overwrites it, and RunOpenSeesAnalysis
                ' ensures this by waiting.
                TclEarthquakeAnalysis(folder, Me.Selection.GMbuckets(i).GMlist(repeatedEQsMat(ii)), numSteps, i * n + ii, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0)


                'Run opensees

                RunOpenSeesAnalysis(folder, i * n + ii)

            Next ii
        Next i

    End Sub

    ''' <summary>
    ''' The script runs the gravity stage, holds it with loadConst, then sets up the ground-motion
    ''' stage with dt, id, scale and duration. It adds the optional performance and fragility
    ''' exports around the analysis lines. Both Optional flags default to False.
    ''' </summary>
    Public Sub TclEarthquakeAnalysis(ByRef folder As String, ByRef motion As HelixPile.groundMotion, ByRef numSteps As Integer, ByRef recordId As Integer, Optional withPerformance As Boolean = 0, Optional withFragility As Boolean = 0)

        FileOpen(BinaryResources.GetInt(0), folder & TextDecoder.Decode("TclEarthquakeAnalysis.tcl", 62867), OpenMode.Output)

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 58631)) 'Removing possible existing analysis

        If withPerformance Then
            ' Performance recorders are set up before the gravity stage only when withPerformance
            ' is set.
            Model.preTCLRecorders(recordId)
        End If

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 61844)) 'Removing possible existing analysis
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source gravity_settings.tcl", 62862))

        ' This path passes a different resource value to TclGravityLoads than the static path
        ' does.
        Model.TclGravityLoads(BinaryResources.GetInt(45))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 57632))
        ' loadConst -time 0.0 keeps the gravity loads constant and resets the time, so the
        ' ground-motion stage starts at zero.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("loadConst -time 0.0;", 60983))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 58669))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source earthquake_settings.tcl", 61563))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61906))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59313))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61190))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61310))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62207))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59413))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57605))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62848))

        ' Numbers are joined with VB's default, culture-dependent string conversion, so the
        ' decimal separator in the script follows the current culture. Both this line and the next
        ' use the same dt, id and scaled factor.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("set dtn ", 60498) & motion.dt & TextDecoder.Decode("", 62036) & recordId & TextDecoder.Decode("", 58245) & BinaryResources.GetDouble(1642) * motion.scale & TextDecoder.Decode("", 62003))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62982) & motion.dt & TextDecoder.Decode("", 62036) & recordId & TextDecoder.Decode("", 58083) & BinaryResources.GetDouble(1642) * motion.scale & TextDecoder.Decode("", 62003))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58337) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 62817))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63316) & BinaryResources.GetInt(3) & TextDecoder.Decode("", 63724))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("set dt ", 60156) & motion.dt & TextDecoder.Decode("", 57495))
        ' The value written is a duration, not a count: 2000 steps at dt 0.01 gives 20.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("set eqNumSteps ", 58311) & numSteps * motion.dt & TextDecoder.Decode("", 62781))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62120))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62120))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61375))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57488))

        ' earthquake_settings.tcl is sourced again, followed by the same four TextDecoder calls
        ' that came after its first source.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source earthquake_settings.tcl", 61563))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61906))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59313))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61190))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61310))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58800))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62289))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63235))

        ' Saving model and results

        If withPerformance Then
            ' Export files are opened before recorders are re-added, and the matching close or
            ' finish calls come at the end.
            Model.exportPerformanceFileOpen(recordId)
        End If
        If withFragility Then
            Model.exportFragilityFilesOpen(recordId)
        End If

        ' Recorders are cleared and re-added so the export recorders below start from a clean set.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("    remove recorders", 63122))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("    add recorders", 63231))

        If withPerformance Then
            Model.exportPerformanceRecorders(recordId)
        End If
        If withFragility Then
            Model.exportFragility(recordId)
        End If

        ' A second loadConst follows the export setup and precedes the closing block of analysis
        ' lines.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("loadConst -time 0.0; ", 61602))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("#remove recorders;", 62815))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis;", 63082))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60856))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58347))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61022))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57513))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58347))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 57632))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57444))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62889))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62477))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58589))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61493))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60430))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 57632))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63740))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 57632))

        ' The export files are closed after every analysis line is printed, pairing with the opens
        ' above under the same flags.
        If withPerformance Then
            Model.exportPerformanceFileClose(recordId)
        End If
        If withFragility Then
            Model.exportFragilityFiles(recordId)
        End If

        ' Closes the script. Callers run it only after this point, so the batch never reads a
        ' half-written file.
        FileClose(BinaryResources.GetInt(0))

    End Sub

    ''' <summary>
    ''' Same script as TclEarthquakeAnalysis, but named with recordId (id 23 gives
    ''' TclEarthquakeAnalysis23.tcl), so many scripts can sit side by side for concurrent runs. Keep
    ''' the two bodies in step when either changes.
    ''' </summary>
    Public Sub TclEarthquakeAnalysisParallel(ByRef folder As String, ByRef motion As HelixPile.groundMotion, ByRef numSteps As Integer, ByRef recordId As Integer, Optional withPerformance As Boolean = 0, Optional withFragility As Boolean = 0)

        FileOpen(BinaryResources.GetInt(0), folder & TextDecoder.Decode("TclEarthquakeAnalysis", 59775) & recordId & TextDecoder.Decode(".tcl", 61015), OpenMode.Output)

        ' The first line printed names this same per-record file, built with the same id and
        ' extension.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source TclEarthquakeAnalysis", 60844) & recordId & TextDecoder.Decode(".tcl", 61015))

        If withPerformance Then
            Model.preTCLRecorders(recordId)
        End If

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 59303)) 'Removing possible existing analysis
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source gravity_settings.tcl", 58643))

        ' Uses the same gravity-load argument as the single-file version.
        Model.TclGravityLoads(BinaryResources.GetInt(45))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 61990))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("loadConst -time 0.0;", 57347))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis", 61456))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source earthquake_settings.tcl", 62565))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58158))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62191))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62785))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58896))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62515))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63083))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60949))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59672))

        ' The dt, id and scale lines match the single-file version exactly, apart from the decode
        ' keys.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("set dtn ", 60099) & motion.dt & TextDecoder.Decode("", 62514) & recordId & TextDecoder.Decode("", 58580) & BinaryResources.GetDouble(1642) * motion.scale & TextDecoder.Decode("", 60138))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58285) & motion.dt & TextDecoder.Decode("", 62514) & recordId & TextDecoder.Decode("", 59973) & BinaryResources.GetDouble(1642) * motion.scale & TextDecoder.Decode("", 60138))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57373) & BinaryResources.GetInt(0) & TextDecoder.Decode("", 61320))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59653) & BinaryResources.GetInt(3) & TextDecoder.Decode("", 58134))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("set dt ", 59428) & motion.dt & TextDecoder.Decode("", 57917))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("set eqNumSteps ", 63619) & numSteps * motion.dt & TextDecoder.Decode("", 58989))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59638))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59638))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58708))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 59729))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("source earthquake_settings.tcl", 62565))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58158))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62191))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62785))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58896))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57479))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62172))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63678))

        ' Saving model and results

        If withPerformance Then
            Model.exportPerformanceFileOpen(recordId)
        End If
        If withFragility Then
            Model.exportFragilityFilesOpen(recordId)
        End If

        ' The recorder reset and export hooks below follow the same order as in
        ' TclEarthquakeAnalysis.
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("    remove recorders", 62363))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("    add recorders", 61823))

        If withPerformance Then
            Model.exportPerformanceRecorders(recordId)
        End If
        If withFragility Then
            Model.exportFragility(recordId)
        End If

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("loadConst -time 0.0; ", 59782))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("#remove recorders;", 58009))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("wipeAnalysis;", 58129))

        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63348))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63359))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57852))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61746))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63359))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 61990))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 61394))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 62903))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60234))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 60785))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 63635))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 58684))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 61990))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("", 57806))
        PrintLine(BinaryResources.GetInt(0), TextDecoder.Decode("remove recorders;", 61990))

        If withPerformance Then
            Model.exportPerformanceFileClose(recordId)
        End If
        If withFragility Then
            Model.exportFragilityFiles(recordId)
        End If

        ' Closes the per-record script. Workers only start after every script has been written and
        ' closed in the first phase.
        FileClose(BinaryResources.GetInt(0))

    End Sub

    ''' <summary>
    ''' Opens TclPeformanceRecorders.tcl and lets Model.exportFragility write into it while it is
    ''' open.
    ''' </summary>
    Public Sub TclPeformanceRecorders(ByRef folder As String, ByRef recordId As Integer)

        FileOpen(BinaryResources.GetInt(0), folder & TextDecoder.Decode("TclPeformanceRecorders.tcl", 58421), OpenMode.Output)
        Model.exportFragility(recordId)

        FileClose(BinaryResources.GetInt(0))

    End Sub

    ''' <summary>
    ''' Builds a list with one PGA value per record, grouped interval by interval in interval order,
    ''' and hands it to Model.importFragilities.
    ''' </summary>
    Public Sub ImportProbabilisticData(folder)

        Dim repeatedEQsMat As New List(Of Double)

        For i = 0 To Me.Selection.PgaIntervals.Count - BinaryResources.GetInt(0)
            ' Each interval's value is appended once per inner iteration, from a resource start
            ' value up to RecordsPerPga.
            For ii = BinaryResources.GetInt(0) To Me.RecordsPerPga
                repeatedEQsMat.Add(Me.Selection.PgaIntervals(i))
            Next ii
        Next i

        ' The record count passed is intervals times RecordsPerPga, so RecordsPerPga must hold the
        ' value set by the sampling run that wrote the files.
        Model.importFragilities(folder, Me.Selection.PgaIntervals.Count * Me.RecordsPerPga, repeatedEQsMat)

    End Sub

    ''' <summary>
    ''' Starts runDeepSoil.bat in folder, with folder as the working directory, so relative paths in
    ''' the scripts resolve there. recordId is not used.
    ''' </summary>
    Public Sub RunOpenSeesAnalysis(folder, recordId)


        Dim mytExitCode As Integer
        Using myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo() With {.FileName = folder + TextDecoder.Decode("runDeepSoil.bat", 61461), .Arguments = TextDecoder.Decode("", 60715), .WorkingDirectory = folder, .WindowStyle = CType(BinaryResources.GetInt(0), ProcessWindowStyle)})
            ' Blocks the caller until the batch exits. The sequential loops depend on this when
            ' they reuse fixed script names.
            myProcess.WaitForExit()

            mytExitCode = myProcess.ExitCode
        End Using

        ' A non-zero exit code only shows a message box, and nothing is thrown. Callers carry on,
        ' so PerformStaticAnalysis still calls Model.import after a failed run.
        If mytExitCode <> 0 Then
            MsgBox(TextDecoder.Decode("Error in openSees. Exit code", 58653) & mytExitCode)
        End If



    End Sub

    ''' <summary>
    ''' Passes the per-record script name as the batch argument, so each worker runs its own script
    ''' in the shared folder.
    ''' </summary>
    Public Sub RunOpenSeesAnalysisParallel(folder, recordId)


        Dim mytExitCode As Integer
        Using myProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo() With {.FileName = folder + TextDecoder.Decode("runDeepSoil.bat", 62909), .Arguments = TextDecoder.Decode("TclEarthquakeAnalysis", 59291) & recordId & TextDecoder.Decode(".tcl", 58530), .WorkingDirectory = folder, .WindowStyle = CType(BinaryResources.GetInt(3), ProcessWindowStyle)})
            myProcess.WaitForExit()

            mytExitCode = myProcess.ExitCode
        End Using

        ' MsgBox blocks the calling worker until it is dismissed, which holds up the rest of that
        ' worker's ids.
        If mytExitCode <> 0 Then
            MsgBox(TextDecoder.Decode("Error in openSees. Exit code", 61481) & mytExitCode)
        End If

    End Sub

    ''' <summary>
    ''' Returns count indices into bucket.GMlist. The function has no declared return type, so
    ''' callers get it as Object and index it late-bound.
    ''' </summary>
    Public Function repeatedEQs(count As Integer, bucket As HelixPile.GroundMotionBucket)

        Dim ff As New List(Of Integer)

        ' ii is not assigned, so it starts at the Integer default of 0, and the first slot always
        ' gets index 0.
        Dim ii As Integer

        For i = 0 To count - BinaryResources.GetInt(0)

            ff.Add(ii)
            ' On reaching the bucket's last index, the cursor wraps to a resource value instead of
            ' advancing, so slots reuse records when count exceeds the list.
            If ii = bucket.GMlist.Count - BinaryResources.GetInt(0) Then
                ii = BinaryResources.GetInt(1)
            Else
                ii = ii + BinaryResources.GetInt(0)
            End If

        Next i

        Return ff

    End Function

    ''' <summary>
    ''' Copies gmFolder\GMfiles\&lt;name&gt;.g to folder\g&lt;id&gt;.dat, for example id 23 gives
    ''' g23.dat, which is the file editGM reads. Both folders need a trailing separator.
    ''' </summary>
    Public Sub GetGMs(gmFolder, gmName, recordId, folder)
        My.Computer.FileSystem.CopyFile(gmFolder & TextDecoder.Decode("GMfiles\", 57800) & gmName & TextDecoder.Decode(".g", 62242), folder & TextDecoder.Decode("g", 59342) & recordId & TextDecoder.Decode(".dat", 62242), BinaryResources.GetInt(0) <> 0)
    End Sub

    ''' <summary>
    ''' Copies the named file to a g&lt;id&gt;.g name in folder.
    ''' </summary>
    Public Sub GetGMsFilename(sourceFolder, fileName, recordId, folder)
        My.Computer.FileSystem.CopyFile(sourceFolder & TextDecoder.Decode("", 59829) & fileName, folder & TextDecoder.Decode("g", 59368) & recordId & TextDecoder.Decode(".g", 59931), BinaryResources.GetInt(0) <> 0)
    End Sub

    ''' <summary>
    ''' Reads g&lt;id&gt;.dat and keeps the window AriaIntensity picks, using one of two ratio
    ''' pairs. It writes the window's cosine and sine projections to .a1 and .a2 and returns the
    ''' window length as the step count.
    ''' </summary>
    Public Function editGM(recordId, folder, angle, Optional fullRange = True)

        Dim GM As List(Of Double) = ReadNGA(folder & TextDecoder.Decode("g", 58900) & recordId & TextDecoder.Decode(".dat", 60363))

        Dim GMA As List(Of Double)

        Dim id, ii As Integer

        ' fullRange is compared with a resource-derived Boolean to choose which pair of lower and
        ' upper ratios sets the window.
        If fullRange = (BinaryResources.GetInt(0) <> 0) Then
            AriaIntensity(GM, BinaryResources.GetDouble(1841), BinaryResources.GetDouble(248), id, ii)
        Else
            AriaIntensity(GM, BinaryResources.GetDouble(426), BinaryResources.GetDouble(428), id, ii)
        End If

        ' The count ii - id leaves out the end sample: id 100 and ii 900 keep 800 samples starting
        ' at index 100. If AriaIntensity sets neither index, both stay 0 and the range is empty.
        GMA = GM.GetRange(id, ii - id)

        Dim aa As New List(Of Double)
        Dim aa1 As New List(Of Double)

        For i = 0 To GMA.Count - BinaryResources.GetInt(0)

            ' Both components use the same scaled angle, so each pair satisfies a1² + a2² =
            ' GMA(i)². For example, 0.2 with cosine 0.6 and sine 0.8 gives 0.12 and 0.16.
            aa.Add(GMA(i) * Math.Cos(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10)))
            aa1.Add(GMA(i) * Math.Sin(angle / BinaryResources.GetInt(2109) * BinaryResources.GetInt(3) * BinaryResources.GetDouble(10)))

        Next i

        writeNGA(aa, folder & TextDecoder.Decode("g", 58900) & recordId & TextDecoder.Decode(".a1", 60421))
        writeNGA(aa1, folder & TextDecoder.Decode("g", 58900) & recordId & TextDecoder.Decode(".a2", 62979))

        ' This count becomes numSteps for the earthquake script.
        Return GMA.Count

    End Function

    ''' <summary>
    ''' Writes values in fixed-width rows, taking one base index plus four resource offsets per row
    ''' and joining them with two spaces. A final line holds whatever follows the last full row.
    ''' </summary>
    Public Sub writeNGA(ByRef values As List(Of Double), path As String)

        Using writer As New System.IO.StreamWriter(path)

            Dim i As Double

            ' i is a Double, so i times the row width is converted to an Integer when the list is
            ' indexed.
            For i = 0 To Math.Floor((values.Count - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(9)

                writer.WriteLine(values(i * BinaryResources.GetDouble(60)) & TextDecoder.Decode("  ", 59406) & values(i * BinaryResources.GetDouble(60) + BinaryResources.GetDouble(9)) & TextDecoder.Decode("  ", 59406) & values(i * BinaryResources.GetDouble(60) + BinaryResources.GetDouble(11)) & TextDecoder.Decode("  ", 59406) & values(i * BinaryResources.GetDouble(60) + BinaryResources.GetDouble(43)) & TextDecoder.Decode("  ", 59406) & values(i * BinaryResources.GetDouble(60) + BinaryResources.GetDouble(15)))

            Next i

            Dim st As String = ""

            ' hhh is the first index after the last full row: the last row's number times the row
            ' width, plus one more width.
            Dim hhh As Double = (Math.Floor((values.Count - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(60)) - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(60) + BinaryResources.GetDouble(60)

            ' Leftover values go onto one space-separated line, at the resource step, up to the
            ' end of the list.
            For i1 = hhh To values.Count - BinaryResources.GetInt(0) Step BinaryResources.GetDouble(9)
                st = st & values(i1) & TextDecoder.Decode(" ", 57573)
            Next i1

            writer.WriteLine(st)

        End Using


    End Sub

    ''' <summary>
    ''' Reads the file line by line, splits each line on the decoded separators with empty entries
    ''' dropped, and collects the tokens as Doubles. The return type is undeclared, so callers
    ''' receive Object.
    ''' </summary>
    Public Function ReadNGA(path As String)

        Dim aa As New System.Collections.Generic.List(Of Double)

        Using reader As New IO.StreamReader(path)

        While reader.EndOfStream = False

            Dim line As String = reader.ReadLine()
            Dim words As String() = line.Split({TextDecoder.Decode(" ", 62006), TextDecoder.Decode("", 58677)}, StringSplitOptions.RemoveEmptyEntries)


            ' Tokens before the resource start index on each line are skipped. The rest are
            ' appended up to the last token.
            For i As Integer = BinaryResources.GetInt(1) To words.GetUpperBound(BinaryResources.GetInt(1))

                ' Adding a string to a List(Of Double) converts it implicitly and
                ' culture-dependently. A non-numeric token throws, and ReadNGA has no handler.
                aa.Add(words(i))

            Next


        End While

        End Using

        Return aa

    End Function

    ''' <summary>
    ''' Makes three passes over values. The first totals a running sum built from each value and its
    ''' predecessor, and the next two find the first index where the sum reaches lowerRatio and then
    ''' upperRatio of that total.
    ''' </summary>
    Public Sub AriaIntensity(ByRef values, lowerRatio, upperRatio, ByRef startIndex, ByRef endIndex)

        ' Both psum and the later prob start from the same resource value, so the thresholds
        ' compare like with like.
        Dim psum As Double = BinaryResources.GetDouble(8)

        ' The count is read through a late-bound CallByName property get, so values can be any
        ' object exposing it. Each term reads values at i minus an offset, so the start index must
        ' leave a valid predecessor.
        For i = BinaryResources.GetInt(0) To CallByName(values, TextDecoder.Decode("", 58576), CallType.Get) - BinaryResources.GetInt(0)

            psum = psum + (values(i) ^ BinaryResources.GetInt(3) + values(i - BinaryResources.GetInt(0)) ^ BinaryResources.GetInt(3)) / BinaryResources.GetInt(3)

        Next i

        Dim prob As Double = BinaryResources.GetDouble(8)

        For i = BinaryResources.GetInt(0) To CallByName(values, TextDecoder.Decode("", 58576), CallType.Get) - BinaryResources.GetInt(0)

            prob = prob + (values(i) ^ BinaryResources.GetInt(3) + values(i - BinaryResources.GetInt(0)) ^ BinaryResources.GetInt(3)) / BinaryResources.GetInt(3)

            ' The search stops at the first crossing. With terms 1, 2, 3, 4 (total 10) and
            ' lowerRatio 0.05, the threshold 0.5 is reached at the first term.
            If prob >= lowerRatio * psum Then

                startIndex = i
                Exit For

            End If

        Next i

        ' The sum is reset so the upper search starts again from the beginning of values rather
        ' than from startIndex.
        prob = BinaryResources.GetDouble(8)

        For i = BinaryResources.GetInt(0) To CallByName(values, TextDecoder.Decode("", 58576), CallType.Get) - BinaryResources.GetInt(0)

            prob = prob + (values(i) ^ BinaryResources.GetInt(3) + values(i - BinaryResources.GetInt(0)) ^ BinaryResources.GetInt(3)) / BinaryResources.GetInt(3)

            ' With the same terms and upperRatio 0.95, the threshold 9.5 is reached only at the
            ' fourth term. A ratio above 1 is never reached, so endIndex keeps the caller's value.
            If prob >= upperRatio * psum Then

                endIndex = i
                Exit For

            End If

        Next i

    End Sub

    ''' <summary>
    ''' Writes an Earthquake element with an EQType attribute from a resource value and nests
    ''' Model's XML inside it. Model.WriteXML must leave its own elements balanced, because
    ''' WriteEndElement closes whatever element is open.
    ''' </summary>
    Public Sub WriteXML(ByRef writer As XmlWriter)

        writer.WriteStartElement(TextDecoder.Decode("Earthquake", 63150))
        writer.WriteAttributeString(TextDecoder.Decode("EQType", 58307), BinaryResources.GetInt(1))

        Model.WriteXML(writer)

        writer.WriteEndElement()

    End Sub

    Public Sub LoadSchemeXML(ByRef writer As XmlWriter)

    End Sub

End Class
