''' <summary>
''' Drives OpenSees runs from generated Tcl scripts: the record routines write Tcl commands with
''' PrintLine to file number 1, which the caller must already have open, and RunTcl or RunTclFEM
''' then runs OpenSees.exe on the finished script in its working directory. The get routines read
''' the whitespace-separated text files left in that directory back into the caller's result
''' structures, filling arrays by line index. The script and the readers are linked only by file
''' names, such as ExitCode.txt for getExitCode and the numbered stressPile files for getPushoverFY.
''' The static blocks end with loadConst, which holds their loads constant for any pushover block
''' written after them. SkipLateralAnalysisMessages is shared state that silences the message boxes
''' raised by RunTcl and getExitCode.
''' </summary>
Module OpenSeesOperator
    ''' <summary>
    ''' Global switch read by RunTcl and getExitCode. When True, their error message boxes are
    ''' suppressed, but the exit codes are still passed back. RunTclFEM does not check it.
    ''' </summary>
    Public SkipLateralAnalysisMessages As Boolean = False


    ''' <summary>
    ''' Starts OpenSees.exe in a hidden window with "&lt;tclname&gt;.tcl" as its argument and
    ''' directoryUrl as the working directory, then blocks the calling thread until the process
    ''' exits. directoryUrl is joined to the file names with no separator, so it must already end in
    ''' one. exitcode is written only when the process returns nonzero, so the caller must set it to
    ''' 0 first to tell success from failure.
    ''' </summary>
    Public Sub RunTcl(ByVal directoryUrl As String, ByVal tclname As String, Optional ByRef exitcode As Integer = 0)
        Dim phi1 As Process = Process.Start(New ProcessStartInfo With {
            .FileName = directoryUrl & "OpenSees.exe",
            .Arguments = tclname & ".tcl",
            .WorkingDirectory = directoryUrl,
            .WindowStyle = ProcessWindowStyle.Hidden
            })
        phi1.WaitForExit()
        ' ExitCode can only be read once the process has exited, which the wait above ensures.
        Dim phi2 As Integer = phi1.ExitCode
        If phi2 <> 0 Then
            exitcode = phi2
            If HelixPile.OpenSeesOperator.SkipLateralAnalysisMessages = False Then MsgBox("Analysis - error code: " & phi2)
        End If
    End Sub
    ''' <summary>
    ''' Launches the same command as RunTcl, but builds FRM_analysisSteps around the running process
    ''' and then polls HasExited instead of calling WaitForExit. The error box here is always shown,
    ''' whatever SkipLateralAnalysisMessages holds. exitcode is again changed only on a nonzero
    ''' result.
    ''' </summary>
    Public Sub RunTclFEM(ByVal directoryUrl As String, ByVal tclname As String, ByRef exitcode As Integer)
        Dim phi1 As Process = Process.Start(New ProcessStartInfo With {
           .FileName = directoryUrl & "OpenSees.exe",
           .Arguments = tclname & ".tcl",
           .WorkingDirectory = directoryUrl,
           .WindowStyle = ProcessWindowStyle.Hidden
           })
        Dim frm As New FRM_analysisSteps(phi1)
        ' The empty loop keeps checking HasExited and ends only once OpenSees has stopped, so
        ' ExitCode below is valid.
        Do
        Loop Until phi1.HasExited
        Dim phi2 As Integer = phi1.ExitCode
        If phi2 <> 0 Then
            exitcode = phi2
            MsgBox("Analysis - error code: " & phi2)
        End If
    End Sub


    ''' <summary>
    ''' Emits a Tcl line that stores the wall-clock start time in milliseconds. closetime reads
    ''' $start, so this line must come earlier in the same script.
    ''' </summary>
    Sub opentime()
        PrintLine(1, "set start [clock milliseconds]")

    End Sub
    ''' <summary>
    ''' Emits the end timestamp and prints the elapsed time in seconds to the OpenSees console. For
    ''' example, a start of 1000 and an end of 3500 give 2500 ms, printed as 2.5.
    ''' </summary>
    Sub closetime()
        PrintLine(1, " set end   [clock milliseconds]")
        PrintLine(1, "set total_seconds [expr $end - $start]")
        ' Dividing by 1000.0 makes Tcl expr use floating-point division. An integer divisor would
        ' truncate 2500/1000 to 2.
        PrintLine(1, "puts  [expr $total_seconds/1000.0]")

    End Sub

    ''' <summary>
    ''' Blocks until no running process has a name that starts with name. Each pass takes a fresh
    ''' WMI listing of Win32_process and ends the loop only if it finds no match. Only the process
    ''' name is upper-cased, so name must be passed in upper case: "OPENSEES" matches
    ''' "OpenSees.exe".
    ''' </summary>
    Public Sub CheckifClosed(name)

        Dim look As Boolean = True

        Do While look
            ' Cleared at the start of each pass, so a pass that finds no match ends the Do While.
            look = False

            Dim wmi = GetObject("winmgmts:  ")
            If Environment.Is64BitOperatingSystem = True Then

                For Each prs As Object In wmi.InstancesOf("Win32_process") ' for 64-bit

                    ' InStr returns 1 only when name sits at the very start of the upper-cased
                    ' process name. A match later in the name gives a larger position and is
                    ' ignored.
                    If InStr(UCase(prs.Name), name) = 1 Then

                        look = True
                        ' One match is enough to force another pass, so the rest of the list is
                        ' not scanned.
                        Exit For
                    End If
                Next
            Else
                For Each prs As Object In wmi.InstancesOf("Win32_process") ' for 32-bit

                    If InStr(UCase(prs.Name), name) = 1 Then

                        look = True
                        Exit For
                    End If
                Next

            End If
        Loop
    End Sub
    ''' <summary>
    ''' Writes the static analysis block into the open script: a convergence test, solver settings,
    ''' four load-controlled steps with fallback algorithms, the final status written to
    ''' ExitCode.txt, and loadConst. CustomTol is a percentage, so UseCustomTol True with CustomTol
    ''' 0.1 gives a test tolerance of 0.001, the same as the default 1.e-3.
    ''' </summary>
    Sub recordStaticANalysis(ByRef UseCustomTol As Boolean, ByRef CustomTol As Double)

        Dim tolvalue As String = "1.e-3"
        If UseCustomTol = True Then
            ' The invariant culture guarantees a period as the decimal separator, which Tcl needs
            ' to parse the number. For example, 0.1 / 100 is written as "0.001".
            tolvalue = (CustomTol / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            PrintLine(1, "test RelativeNormUnbalance " & tolvalue & " 500 0;")
        Else

            PrintLine(1, "test RelativeNormUnbalance 1.e-3 500 0;")
        End If

        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseSYM")
        PrintLine(1, "algorithm KrylovNewton")
        ' A load factor of 0.25 per step, combined with the loop for i = 1 to 4 (i < 5), applies
        ' four increments and brings the pattern to its full factor of 1.0.
        PrintLine(1, "integrator LoadControl 0.25")
        PrintLine(1, "analysis Static")
        PrintLine(1, "for {set i 1} {$i < 5} {incr i} {")
        PrintLine(1, "set ok [analyze 1];")
        ' When a step fails, the script tries NewtonLineSearch and then plain Newton, each only if
        ' the previous attempt still failed. The algorithm is not switched back, so later steps
        ' keep the last one chosen.
        PrintLine(1, " if {$ok != 0} {")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm NewtonLineSearch")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "};")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm Newton")
        PrintLine(1, "set ok [analyze 1 ]")
        PrintLine(1, "};")
        PrintLine(1, "}; ")
        PrintLine(1, "}; ")
        ' The loop does not stop on failure, so the status written is $ok from the final step
        ' only. 0 means converged; getExitCode reads this file.
        PrintLine(1, "set ExitCode  [ open ""ExitCode.txt"" w+]")
        PrintLine(1, "puts $ExitCode  $ok")
        PrintLine(1, "close $ExitCode")
        ' Holds the applied loads constant and resets the domain time to 0, so any analysis
        ' written afterwards starts from this loaded state.
        PrintLine(1, "loadConst -time 0.0")


    End Sub


    ''' <summary>
    ''' Variant of the static block with a caller-chosen number of steps Nits. Each step adds a load
    ''' factor of 1/Nits and the loop runs Nits times, so Nits 4 gives four increments of 0.25. Nits
    ''' must be at least 1 for any step to run. The first test allows one iteration. A failed step
    ''' switches to a relative test with up to 200 iterations, and then to NewtonLineSearch if it
    ''' still fails.
    ''' </summary>
    Sub recordStaticANalysisFullFEM(ByRef UseCustomTol As Boolean, ByRef CustomTol As Double, ByRef Nits As Integer)

        Dim tolvalue As String
        If UseCustomTol = True Then
            tolvalue = (CustomTol / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' CustomTol is again a percentage: 2 gives 0.02, the same as the default 2.e-2 below.
            PrintLine(1, "test NormUnbalance  " & tolvalue & " 1 1;")
        Else

            PrintLine(1, "test NormUnbalance 2.e-2 1 1;")
        End If

        PrintLine(1, "constraints Transformation")
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system UmfPack")
        PrintLine(1, "algorithm KrylovNewton -iterate ""initial"" -increment ""initial""  -maxDim 200")
        PrintLine(1, "integrator LoadControl " & 1 / Nits)
        PrintLine(1, "analysis Static")

        ' Nits + 1 is the exclusive bound of the Tcl loop, so i runs from 1 to Nits.
        PrintLine(1, "for {set i 1} {$i < " & Nits + 1 & "} {incr i} {")
        PrintLine(1, "set ok [analyze 1];")
        PrintLine(1, " if {$ok != 0} {")
        PrintLine(1, "if {$ok != 0} {")
        ' Like the fallback algorithm, this replacement test stays in force for all remaining
        ' steps once any step has failed.
        If UseCustomTol = True Then
            tolvalue = (CustomTol / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            PrintLine(1, "test RelativeNormUnbalance  " & tolvalue & " 200 1;")
        Else
            PrintLine(1, "test RelativeNormUnbalance 2.e-2 200 1;")
        End If
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "};")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm NewtonLineSearch")
        PrintLine(1, "set ok [analyze 1 ]")
        PrintLine(1, "};")
        PrintLine(1, "}; ")
        PrintLine(1, "}; ")
        PrintLine(1, "set ExitCode  [ open ""ExitCode.txt"" w+]")
        PrintLine(1, "puts $ExitCode  $ok")
        PrintLine(1, "close $ExitCode")
        PrintLine(1, "loadConst -time 0.0")


    End Sub
    ''' <summary>
    ''' Writes a displacement-controlled pushover for a 2D model. The script reads DispHist.out, a
    ''' whitespace-separated list of cumulative target displacements for DOF ControlDOf at node
    ''' ControlNodeid. After each step it writes the local forces of elements idstart through
    ''' idfinish - 1 to stressPile1.txt, stressPile2.txt and so on, one file per step, and
    ''' getPushoverFY reads these files. A step that still fails after every fallback ends the
    ''' script with return -1.
    ''' </summary>
    Sub recordPushoverANalysis(ControlNodeid, ControlDOf, idstart, idfinish, numofSteps)

        PrintLine(1, "set IDctrlNode " & ControlNodeid)
        PrintLine(1, "set IDctrlDOF " & ControlDOf)

        PrintLine(1, "set filename ""DispHist.out""")
        PrintLine(1, "set dispID [open $filename r];")
        PrintLine(1, "set disp_hist [read $dispID]")
        PrintLine(1, "close $dispID")
        PrintLine(1, "set lengthDisp [llength $disp_hist]")


        PrintLine(1, "")
        ' Pattern 2 holds a unit reference load in the first DOF of the control node, given as
        ' three values for a node with three DOFs. DisplacementControl scales this pattern to
        ' reach each target displacement.
        PrintLine(1, "pattern Plain 2 Linear {; ")
        PrintLine(1, "load $IDctrlNode 1 0.0 0.0")
        PrintLine(1, "}")
        PrintLine(1, "")
        PrintLine(1, "constraints Transformation;" & vbTab & vbTab)
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseGeneral -piv")
        ' $Tol, $maxNumIter and $TestType are used only by the fallback path below; the main test
        ' is the RelativeNormUnbalance line.
        PrintLine(1, "set Tol 1.e-10;                        ")
        PrintLine(1, "set maxNumIter 6;              ")
        PrintLine(1, "set printFlag 0; ")
        PrintLine(1, "set TestType EnergyIncr ;" & vbTab)
        PrintLine(1, "test RelativeNormUnbalance 1.e-4 1000 0;")
        PrintLine(1, "set algorithmType NewtonLineSearch")
        PrintLine(1, "algorithm $algorithmType;        ")
        PrintLine(1, "")
        PrintLine(1, "set zeroD 0")
        PrintLine(1, "set D0 0.0")
        PrintLine(1, "set fid 1")
        ' BEGIN: foreach
        PrintLine(1, "foreach Dstep $disp_hist {")
        PrintLine(1, "set D1 $Dstep")
        ' The list holds cumulative values, so each step applies only the difference from the
        ' previous target. For targets 0.01 and then 0.03, the increments are 0.01 and then 0.02.
        PrintLine(1, "set Dincr [expr $D1 - $D0]")
        PrintLine(1, "integrator DisplacementControl $IDctrlNode $IDctrlDOF $Dincr")
        PrintLine(1, "analysis Static")
        PrintLine(1, "# ----------------------------------------------first analyze command------------------------")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "# ----------------------------------------------if convergence failure-------------------------")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "# if analysis fails, we try some other stuff")
        PrintLine(1, "if {$ok != 0} {")
        ' First fallback: Newton with initial stiffness under a displacement-increment test of up
        ' to 2000 iterations. Afterwards the test is set to EnergyIncr with 6 iterations rather
        ' than back to RelativeNormUnbalance, and it stays that way for all later steps.
        PrintLine(1, "test NormDispIncr $Tol 2000 0")
        PrintLine(1, "algorithm Newton -initial")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "test $TestType $Tol $maxNumIter 0")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        ' The next fallbacks are Broyden and then NewtonLineSearch 0.8, each run only if the step
        ' is still failing. Each one restores $algorithmType afterwards.
        PrintLine(1, "algorithm Broyden 8")
        PrintLine(1, "set ok [analyze 1 ]")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm NewtonLineSearch 0.8")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        ' return -1 stops evaluation of the whole script, so no later steps run and no further
        ' stressPile files are written.
        PrintLine(1, "return -1")
        PrintLine(1, "}; # end if")
        PrintLine(1, "}; # end if")
        ' This line is reached only after a converged step, because a failure has already
        ' returned. D0 therefore always holds the last displacement actually reached.
        PrintLine(1, "set D0 $D1; # move to next step")
        PrintLine(1, "set stressPile  [ open ""stressPile$fid.txt"" w+]")
        ' The upper bound is exclusive: idstart 1 and idfinish 11 record elements 1 to 10.
        PrintLine(1, "for {set i " & idstart & "} {$i < " & idfinish & "} {incr i} {")

        PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
        PrintLine(1, "}")
        PrintLine(1, "close $stressPile")
        PrintLine(1, "set fid [expr {$fid+1}];")
        PrintLine(1, "}; # end Dstep")
        PrintLine(1, "")
    End Sub

    ''' <summary>
    ''' 3D version for a control node with six DOFs. The unit load goes in the translational
    ''' direction dir, where 0, 1 and 2 select X, Y and Z; any other dir leaves pattern 2 empty. The
    ''' main tolerance comes from SetTol and Tol, with 150 iterations, and KrylovNewton is the
    ''' default algorithm. The stepping, fallbacks and stressPile output match
    ''' recordPushoverANalysis.
    ''' </summary>
    Sub recordPushoverANalysis3D(ControlNodeid, ControlDOf, idstart, idfinish, numofSteps, dir, SetTol, Tol)

        PrintLine(1, "set IDctrlNode " & ControlNodeid)
        PrintLine(1, "set IDctrlDOF " & ControlDOf)

        PrintLine(1, "set filename ""DispHist.out""")
        PrintLine(1, "set dispID [open $filename r];")
        PrintLine(1, "set disp_hist [read $dispID]")
        PrintLine(1, "close $dispID")
        PrintLine(1, "set lengthDisp [llength $disp_hist]")


        PrintLine(1, "")
        PrintLine(1, "pattern Plain 2 Linear {; ")
        If dir = 0 Then
            PrintLine(1, "load $IDctrlNode 1 0.0 0.0 0 0 0")
        ElseIf dir = 1 Then
            PrintLine(1, "load $IDctrlNode 0 1 0.0 0 0 0")
        ElseIf dir = 2 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 1 0 0 0")
        End If

        PrintLine(1, "}")
        PrintLine(1, "")
        PrintLine(1, "constraints Transformation;" & vbTab & vbTab)
        PrintLine(1, "numberer RCM")
        PrintLine(1, "system SparseGeneral -piv")
        ' The Tcl variable Tol set here is 1e-10 and is used only by the fallback test. It is
        ' separate from the VB parameter Tol, which sets only the main RelativeNormUnbalance
        ' tolerance.
        PrintLine(1, "set Tol 1.e-10;                        ")
        PrintLine(1, "set maxNumIter 6;              ")
        PrintLine(1, "set printFlag 0; ")
        PrintLine(1, "set TestType EnergyIncr ;" & vbTab)
        If SetTol = True Then
            ' Tol is a percentage, so 5 gives a tolerance of 0.05.
            Dim TolMult As Double = Tol / 100
            PrintLine(1, "test RelativeNormUnbalance " & TolMult & " 150 1;")
        Else
            PrintLine(1, "test RelativeNormUnbalance 2.e-2 150 1;")
        End If

        PrintLine(1, "set algorithmType KrylovNewton")
        PrintLine(1, "algorithm $algorithmType;        ")
        PrintLine(1, "")
        PrintLine(1, "set zeroD 0")
        PrintLine(1, "set D0 0.0")
        PrintLine(1, "set fid 1")
        ' BEGIN: foreach
        PrintLine(1, "foreach Dstep $disp_hist {")
        PrintLine(1, "set D1 $Dstep")
        PrintLine(1, "set Dincr [expr $D1 - $D0]")
        PrintLine(1, "integrator DisplacementControl $IDctrlNode $IDctrlDOF $Dincr")
        PrintLine(1, "analysis Static")
        PrintLine(1, "# ----------------------------------------------first analyze command------------------------")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "# ----------------------------------------------if convergence failure-------------------------")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "# if analysis fails, we try some other stuff")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "test NormDispIncr $Tol 2000 0")
        PrintLine(1, "algorithm Newton -initial")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "test $TestType $Tol $maxNumIter 0")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm Broyden 8")
        PrintLine(1, "set ok [analyze 1 ]")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm NewtonLineSearch 0.8")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "return -1")
        PrintLine(1, "}; # end if")
        PrintLine(1, "}; # end if")
        PrintLine(1, "set D0 $D1; # move to next step")
        PrintLine(1, "set stressPile  [ open ""stressPile$fid.txt"" w+]")
        PrintLine(1, "for {set i " & idstart & "} {$i < " & idfinish & "} {incr i} {")

        PrintLine(1, "puts $stressPile [eleResponse $i  localForces]")
        PrintLine(1, "}")
        PrintLine(1, "close $stressPile")
        PrintLine(1, "set fid [expr {$fid+1}];")
        PrintLine(1, "}; # end Dstep")
        PrintLine(1, "")
    End Sub
    ''' <summary>
    ''' Pile group pushover: pattern 2 puts a unit load on the control node in DOF dir, where 0 to 5
    ''' cover the three translations and the three rotations. No constraints, numberer, system, test
    ''' or algorithm command is written here, so the first analyze of each step uses whatever
    ''' settings are in effect from earlier in the script. Unlike the other two pushover writers,
    ''' this one writes no element forces per step.
    ''' </summary>
    Sub recordPushoverANalysisPilegroup(ControlNodeid, ControlDOf, numofSteps, dir, SetTol, Tol)

        PrintLine(1, "set IDctrlNode " & ControlNodeid)
        PrintLine(1, "set IDctrlDOF " & ControlDOf)

        PrintLine(1, "set filename ""DispHist.out""")
        PrintLine(1, "set dispID [open $filename r];")
        PrintLine(1, "set disp_hist [read $dispID]")
        PrintLine(1, "close $dispID")
        PrintLine(1, "set lengthDisp [llength $disp_hist]")


        PrintLine(1, "")
        PrintLine(1, "pattern Plain 2 Linear {; ")
        If dir = 0 Then
            PrintLine(1, "load $IDctrlNode 1 0.0 0.0 0 0 0")
        ElseIf dir = 1 Then
            PrintLine(1, "load $IDctrlNode 0 1 0.0 0 0 0")
        ElseIf dir = 2 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 1 0 0 0")
        ElseIf dir = 3 Then
            PrintLine(1, "load $IDctrlNode 0 0 0 1 0 0")
        ElseIf dir = 4 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 0 0 1 0")
        ElseIf dir = 5 Then
            PrintLine(1, "load $IDctrlNode 0 0.0 0 0 0 1")
        End If

        PrintLine(1, "}")
        PrintLine(1, "")
        PrintLine(1, "")

        PrintLine(1, "set zeroD 0")
        PrintLine(1, "set D0 0.0")
        PrintLine(1, "set fid 1")
        ' BEGIN: foreach
        PrintLine(1, "foreach Dstep $disp_hist {")
        PrintLine(1, "set D1 $Dstep")
        PrintLine(1, "set Dincr [expr $D1 - $D0]")
        PrintLine(1, "integrator DisplacementControl $IDctrlNode $IDctrlDOF $Dincr")
        PrintLine(1, "set Tol 1.e-10;                        ")
        PrintLine(1, "set maxNumIter 6;              ")
        PrintLine(1, "set TestType EnergyIncr ;" & vbTab)
        ' This only sets the variable. The first analyze of each step keeps the current algorithm,
        ' and $algorithmType takes effect only when a fallback restores it.
        PrintLine(1, "set algorithmType NewtonLineSearch")
        PrintLine(1, "analysis Static")

        PrintLine(1, "# ----------------------------------------------first analyze command------------------------")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "# ----------------------------------------------if convergence failure-------------------------")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "# if analysis fails, we try some other stuff")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "test NormDispIncr $Tol 2000 0")
        PrintLine(1, "algorithm Newton -initial")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "test $TestType $Tol $maxNumIter 0")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm Broyden 8")
        PrintLine(1, "set ok [analyze 1 ]")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "algorithm NewtonLineSearch 0.8")
        PrintLine(1, "set ok [analyze 1]")
        PrintLine(1, "algorithm $algorithmType")
        PrintLine(1, "}")
        PrintLine(1, "if {$ok != 0} {")
        PrintLine(1, "return -1")
        PrintLine(1, "}; # end if")
        PrintLine(1, "}; # end if")
        PrintLine(1, "set D0 $D1; # move to next step")
        PrintLine(1, "set fid [expr {$fid+1}];")
        PrintLine(1, "}; # end Dstep")
        PrintLine(1, "")
    End Sub

    ''' <summary>
    ''' Reads disp.txt, one node per line, into PYpileRES in line order. The three columns are X
    ''' displacement, Z displacement and Y rotation. PYpileRES must hold at least as many entries as
    ''' the file has lines. The translations are scaled by ConvLD and the rotation is stored as
    ''' read. If the file is absent, stress is left untouched.
    ''' </summary>
    Sub getDisplacements(url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, angle As Single)

        Dim filename As String = url & "disp.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then
            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                ' With angle 0 the values are copied directly. Otherwise the two translations are
                ' rotated by angle degrees into the result axes.
                If angle = 0 Then
                    stress.PYpileRES(i).DX = stringa(0)
                    stress.PYpileRES(i).DZ = stringa(1)
                    stress.PYpileRES(i).RY = stringa(2)

                    stress.PYpileRES(i).DX *= MOD_3D_Project.generalInfo.ConvLD
                    stress.PYpileRES(i).DZ *= MOD_3D_Project.generalInfo.ConvLD

                    i += 1
                Else
                    ' Degrees are converted to radians with angle * 2π / 360. With angle 90, cos
                    ' is 0 and sin is 1, so DX takes the file's Z value and DZ takes minus the
                    ' file's X value.
                    stress.PYpileRES(i).DX = stringa(0) * Math.Cos(angle * 2 * Math.PI / 360) + stringa(1) * Math.Sin(angle * 2 * Math.PI / 360)
                    stress.PYpileRES(i).DZ = stringa(1) * Math.Cos(angle * 2 * Math.PI / 360) - stringa(0) * Math.Sin(angle * 2 * Math.PI / 360)
                    stress.PYpileRES(i).RY = stringa(2)

                    stress.PYpileRES(i).DX *= MOD_3D_Project.generalInfo.ConvLD
                    stress.PYpileRES(i).DZ *= MOD_3D_Project.generalInfo.ConvLD

                    i += 1
                End If
            Loop
            sr.Dispose()


        End If
    End Sub
    ''' <summary>
    ''' Reads stressPY.txt, one spring force per line in column 0. It stores the force in
    ''' FReaction_XX and the force divided by that node's ProjectionLength in HReaction_XX, so 10
    ''' over 0.5 gives 20. nodes and PYpileRES are indexed in the same line order, so both need an
    ''' entry for every line. Results leave only through stress; the function returns Nothing
    ''' whether the file exists or not. A "/" is added before the file name, unlike in the
    ''' displacement readers.
    ''' </summary>
    Function getPYstress(url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of meshNodePY))

        Dim filename As String = url & "/stressPY.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                ' The division is floating point, so a zero ProjectionLength gives infinity or NaN
                ' rather than an exception.
                stress.PYpileRES(i).HReaction_XX = stringa(0) / nodes(i).ProjectionLength
                stress.PYpileRES(i).FReaction_XX = stringa(0)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Reads stressPile.txt, one 2D element per line with six local end forces: columns 0 to 2 for
    ''' the first end and 3 to 5 for the second. First-end values go to entry i. The second-end
    ''' moment and shear are negated and go to entry i + 1, so PYpileRES must hold one entry more
    ''' than the file has lines. Negating the second-end values puts both ends into one sign
    ''' convention.
    ''' </summary>
    Function getPileStress(url As String, ByRef stress As MOD_HelicalPileResults.StressPoint)

        Dim filename As String = url & "/stressPile.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)

                stress.PYpileRES(i).Paxial = stringa(0)
                ' PaxialBot is the second-end axial force of the same element, negated, so it
                ' stays on entry i.
                stress.PYpileRES(i).PaxialBot = -stringa(3)
                stress.PYpileRES(i).MBOT_XX = stringa(2)
                stress.PYpileRES(i + 1).MTOP_XX = -stringa(5)


                stress.PYpileRES(i).VBOT_XX = stringa(1)
                stress.PYpileRES(i + 1).VTOP_XX = -stringa(4)


                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function
    ''' <summary>
    ''' Reads PushoverOut.out, one pushover step per line: column 0 is the force stored in Fx, and
    ''' column 1 is divided by ConvDX and stored in Dx. PY must hold an entry for every line. It
    ''' then opens stressPile1.txt onward, one file per step, and stores in M the peak moment over
    ''' all elements for that step.
    ''' </summary>
    Sub getPushoverFY(url As String, ByRef PY() As LateralPilePushOverResult, Optional dir As Integer = 0)

        Dim filename As String = url & "PushoverOut.out"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)

                PY(i).Fx = stringa(0)
                PY(i).Dx = stringa(1) / MOD_3D_Project.generalInfo.ConvDX

                i += 1
            Loop
            sr.Dispose()
            Dim face1 As Integer
            Dim face2 As Integer
            ' The rows are 12-value 3D localForces. dir 0 picks columns 5 and 11, the pair
            ' getPileStress3dsingle stores as MBOT_XX and MTOP_XX. dir 1 picks columns 4 and 10,
            ' its MBOT_YY and MTOP_YY. Any other dir leaves both indices at 0, the axial force
            ' column.
            If dir = 0 Then
                face1 = 5
                face2 = 11
            ElseIf dir = 1 Then
                face1 = 4
                face2 = 10
            End If
            ' The count is bounded by both PY's length and the number of pushover lines, so
            ' neither is read past its end. q starts at 1 to match the Tcl counter fid. Each
            ' stressPile file must exist, because StreamReader throws when a file is absent.
            For q = 1 To Math.Min(PY.Length, i)

                filename = url & "stressPile" & q & ".txt"
                Dim sp As New IO.StreamReader(filename)
                Dim MaxM As Single = 0
                Do While sp.EndOfStream = False
                    stringa = sp.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                    ' Values are compared by magnitude but the signed value is kept: moments 3, -7
                    ' and 5 give MaxM = -7.
                    If Math.Abs(CSng(stringa(face1))) > Math.Abs(MaxM) Then MaxM = stringa(face1)
                    If Math.Abs(CSng(stringa(face2))) > Math.Abs(MaxM) Then MaxM = stringa(face2)
                Loop
                PY(q - 1).M = MaxM
                sp.Dispose()
            Next

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds PY.Moment from column 0 and PY.Load from column 1 of each line of PushoverOut.out.
    ''' Both lists are cleared first, so repeated calls replace the data rather than append to it.
    ''' If the file is absent, the lists keep their old contents.
    ''' </summary>
    Sub getPushoverFYpilegroup(url As String, ByRef PY As DeformationPlotHelpers.DeformationPlot, Optional dir As Integer = 0)

        Dim filename As String = url & "PushoverOut.out"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            PY.Moment.Clear()
            PY.Load.Clear()
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)

                PY.Moment.Add(stringa(0))
                PY.Load.Add(stringa(1))

                i += 1
            Loop
            sr.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' Reads the file the same way as the other overload, filling Spush from column 0 and Upush
    ''' from column 1 after clearing both lists.
    ''' </summary>
    Sub getPushoverFYpilegroup(url As String, ByRef PY As PileCapResults3D, Optional dir As Integer = 0)

        Dim filename As String = url & "PushoverOut.out"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            PY.Spush.Clear()
            PY.Upush.Clear()
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)

                PY.Spush.Add(stringa(0))
                PY.Upush.Add(stringa(1))

                i += 1
            Loop
            sr.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' Reads disp&lt;index&gt;.txt for one pile of a group, six columns per node. Columns 3 and 4
    ''' are stored as RY and RX, not in column order. Translations are rounded to 12 decimals and
    ''' then scaled by ConvLD; rotations are stored as read. PYpileRES needs an entry for every
    ''' line.
    ''' </summary>
    Sub getDisplacementsPilegroup(index As String, url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, angle As Single, Optional planangle As Single = 0)

        Dim filename As String = url & "disp" & index & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then
            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRES(i).DX = stringa(0)
                stress.PYpileRES(i).DY = stringa(1)
                stress.PYpileRES(i).DZ = stringa(2)
                stress.PYpileRES(i).RX = stringa(4)
                stress.PYpileRES(i).RY = stringa(3)
                stress.PYpileRES(i).RZ = stringa(5)

                ' Rounding is done in the file's units, before the ConvLD scaling below.
                stress.PYpileRES(i).DX = Math.Round(stress.PYpileRES(i).DX, 12)
                stress.PYpileRES(i).DY = Math.Round(stress.PYpileRES(i).DY, 12)
                stress.PYpileRES(i).DZ = Math.Round(stress.PYpileRES(i).DZ, 12)


                stress.PYpileRES(i).DX *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRES(i).DY *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRES(i).DZ *= MOD_3D_Project.generalInfo.ConvLD
                i += 1

            Loop
            sr.Dispose()


        End If
    End Sub
    ''' <summary>
    ''' Reads the mode shape file eigen&lt;mode&gt;pile&lt;index&gt;.txt. eigenmode is 1-based and
    ''' is stored at slot eigenmode - 1 of each node's DxEigen, DyEigen and DzEigen arrays, which
    ''' must already be large enough. Only the three translations are read, rounded to 12 decimals,
    ''' with no ConvLD scaling.
    ''' </summary>
    Sub getDisplacementsPilegroupEigen(index As String, ByRef eigenmode As Integer, url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, angle As Single, Optional planangle As Single = 0)

        Dim filename As String = url & "eigen" & eigenmode & "pile" & index & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then
            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRES(i).DxEigen(eigenmode - 1) = stringa(0)
                stress.PYpileRES(i).DyEigen(eigenmode - 1) = stringa(1)
                stress.PYpileRES(i).DzEigen(eigenmode - 1) = stringa(2)


                stress.PYpileRES(i).DxEigen(eigenmode - 1) = Math.Round(stress.PYpileRES(i).DxEigen(eigenmode - 1), 12)
                stress.PYpileRES(i).DyEigen(eigenmode - 1) = Math.Round(stress.PYpileRES(i).DyEigen(eigenmode - 1), 12)
                stress.PYpileRES(i).DzEigen(eigenmode - 1) = Math.Round(stress.PYpileRES(i).DzEigen(eigenmode - 1), 12)

                i += 1

            Loop
            sr.Dispose()


        End If
    End Sub


    ''' <summary>
    ''' Single-pile 3D counterpart of getDisplacementsPilegroup. It reads disp.txt with the same
    ''' six-column layout, RX/RY swap, rounding and ConvLD scaling.
    ''' </summary>
    Sub getDisplacements3dsingle(url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, angle As Single)

        Dim filename As String = url & "disp.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then
            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRES(i).DX = stringa(0)
                stress.PYpileRES(i).DY = stringa(1)
                stress.PYpileRES(i).DZ = stringa(2)
                stress.PYpileRES(i).RX = stringa(4)
                stress.PYpileRES(i).RY = stringa(3)
                stress.PYpileRES(i).RZ = stringa(5)

                stress.PYpileRES(i).DX = Math.Round(stress.PYpileRES(i).DX, 12)
                stress.PYpileRES(i).DY = Math.Round(stress.PYpileRES(i).DY, 12)
                stress.PYpileRES(i).DZ = Math.Round(stress.PYpileRES(i).DZ, 12)


                stress.PYpileRES(i).DX *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRES(i).DY *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRES(i).DZ *= MOD_3D_Project.generalInfo.ConvLD
                i += 1

            Loop
            sr.Dispose()


        End If
    End Sub

    ''' <summary>
    ''' Time-step version that reads disp&lt;tid&gt;.txt into PYpileRESDyn(tid). The outer array
    ''' must have an entry at tid, and that entry must have one slot per node line. Column handling
    ''' matches getDisplacements3dsingle.
    ''' </summary>
    Sub getDisplacements3dsingleDyna(url As String, ByRef tid As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint, angle As Single)

        Dim filename As String = url & "disp" & tid & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then
            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRESDyn(tid)(i).DX = stringa(0)
                stress.PYpileRESDyn(tid)(i).DY = stringa(1)
                stress.PYpileRESDyn(tid)(i).DZ = stringa(2)
                stress.PYpileRESDyn(tid)(i).RX = stringa(4)
                stress.PYpileRESDyn(tid)(i).RY = stringa(3)
                stress.PYpileRESDyn(tid)(i).RZ = stringa(5)

                stress.PYpileRESDyn(tid)(i).DX = Math.Round(stress.PYpileRESDyn(tid)(i).DX, 12)
                stress.PYpileRESDyn(tid)(i).DY = Math.Round(stress.PYpileRESDyn(tid)(i).DY, 12)
                stress.PYpileRESDyn(tid)(i).DZ = Math.Round(stress.PYpileRESDyn(tid)(i).DZ, 12)


                stress.PYpileRESDyn(tid)(i).DX *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRESDyn(tid)(i).DY *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRESDyn(tid)(i).DZ *= MOD_3D_Project.generalInfo.ConvLD
                i += 1

            Loop
            sr.Dispose()


        End If
    End Sub

    ''' <summary>
    ''' Pile-group time-step version that reads disp&lt;pindex&gt;dyn&lt;tid&gt;.txt and fills
    ''' PYpileRESDyn(tid) for one pile with the same column handling.
    ''' </summary>
    Sub getDisplacementsgroupDyna(url As String, ByRef pindex As String, ByRef tid As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint, angle As Single)

        Dim filename As String = url & "disp" & pindex & "dyn" & tid & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then
            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRESDyn(tid)(i).DX = stringa(0)
                stress.PYpileRESDyn(tid)(i).DY = stringa(1)
                stress.PYpileRESDyn(tid)(i).DZ = stringa(2)
                stress.PYpileRESDyn(tid)(i).RX = stringa(4)
                stress.PYpileRESDyn(tid)(i).RY = stringa(3)
                stress.PYpileRESDyn(tid)(i).RZ = stringa(5)

                stress.PYpileRESDyn(tid)(i).DX = Math.Round(stress.PYpileRESDyn(tid)(i).DX, 12)
                stress.PYpileRESDyn(tid)(i).DY = Math.Round(stress.PYpileRESDyn(tid)(i).DY, 12)
                stress.PYpileRESDyn(tid)(i).DZ = Math.Round(stress.PYpileRESDyn(tid)(i).DZ, 12)


                stress.PYpileRESDyn(tid)(i).DX *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRESDyn(tid)(i).DY *= MOD_3D_Project.generalInfo.ConvLD
                stress.PYpileRESDyn(tid)(i).DZ *= MOD_3D_Project.generalInfo.ConvLD
                i += 1

            Loop
            sr.Dispose()


        End If
    End Sub

    ''' <summary>
    ''' Reads pile-group spring reactions from stressPY&lt;index&gt;.txt. Columns 0 and 1 are the X
    ''' and Y forces, stored both as forces and as per-length values divided by ProjectionLength.
    ''' All four values are rounded to 8 decimals. Returns Nothing either way; results go through
    ''' stress.
    ''' </summary>
    Function getPYstressPilegroup(index As String, url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of meshNodePY))

        Dim filename As String = url & "/stressPY" & index & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRES(i).HReaction_XX = stringa(0) / nodes(i).ProjectionLength
                stress.PYpileRES(i).HReaction_YY = stringa(1) / nodes(i).ProjectionLength
                stress.PYpileRES(i).FReaction_XX = stringa(0)
                stress.PYpileRES(i).FReaction_YY = stringa(1)

                stress.PYpileRES(i).HReaction_XX = Math.Round(stress.PYpileRES(i).HReaction_XX, 8)
                stress.PYpileRES(i).HReaction_YY = Math.Round(stress.PYpileRES(i).HReaction_YY, 8)
                stress.PYpileRES(i).FReaction_XX = Math.Round(stress.PYpileRES(i).FReaction_XX, 8)
                stress.PYpileRES(i).FReaction_YY = Math.Round(stress.PYpileRES(i).FReaction_YY, 8)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Single-pile 3D counterpart that reads stressPY.txt with the same two-column handling and
    ''' rounding.
    ''' </summary>
    Function getPYstress3dsingle(url As String, ByRef stress As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of meshNodePY))

        Dim filename As String = url & "/stressPY.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRES(i).HReaction_XX = stringa(0) / nodes(i).ProjectionLength
                stress.PYpileRES(i).HReaction_YY = stringa(1) / nodes(i).ProjectionLength
                stress.PYpileRES(i).FReaction_XX = stringa(0)
                stress.PYpileRES(i).FReaction_YY = stringa(1)

                stress.PYpileRES(i).HReaction_XX = Math.Round(stress.PYpileRES(i).HReaction_XX, 8)
                stress.PYpileRES(i).HReaction_YY = Math.Round(stress.PYpileRES(i).HReaction_YY, 8)
                stress.PYpileRES(i).FReaction_XX = Math.Round(stress.PYpileRES(i).FReaction_XX, 8)
                stress.PYpileRES(i).FReaction_YY = Math.Round(stress.PYpileRES(i).FReaction_YY, 8)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function
    ''' <summary>
    ''' Time-step version that reads stressPY&lt;t&gt;.txt into PYpileRESDyn(t). The outer array
    ''' needs an entry at t.
    ''' </summary>
    Function getPYstress3dsingleDyna(url As String, ByRef t As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of meshNodePY))

        Dim filename As String = url & "/stressPY" & t & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRESDyn(t)(i).HReaction_XX = stringa(0) / nodes(i).ProjectionLength
                stress.PYpileRESDyn(t)(i).HReaction_YY = stringa(1) / nodes(i).ProjectionLength
                stress.PYpileRESDyn(t)(i).FReaction_XX = stringa(0)
                stress.PYpileRESDyn(t)(i).FReaction_YY = stringa(1)

                stress.PYpileRESDyn(t)(i).HReaction_XX = Math.Round(stress.PYpileRESDyn(t)(i).HReaction_XX, 8)
                stress.PYpileRESDyn(t)(i).HReaction_YY = Math.Round(stress.PYpileRESDyn(t)(i).HReaction_YY, 8)
                stress.PYpileRESDyn(t)(i).FReaction_XX = Math.Round(stress.PYpileRESDyn(t)(i).FReaction_XX, 8)
                stress.PYpileRESDyn(t)(i).FReaction_YY = Math.Round(stress.PYpileRESDyn(t)(i).FReaction_YY, 8)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Pile-group time-step version that reads stressPY&lt;pindex&gt;dyn&lt;t&gt;.txt into
    ''' PYpileRESDyn(t).
    ''' </summary>
    Function getPYstressGroupDyna(url As String, ByRef pindex As String, ByRef t As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of meshNodePY))

        Dim filename As String = url & "/stressPY" & pindex & "dyn" & t & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)
                stress.PYpileRESDyn(t)(i).HReaction_XX = stringa(0) / nodes(i).ProjectionLength
                stress.PYpileRESDyn(t)(i).HReaction_YY = stringa(1) / nodes(i).ProjectionLength
                stress.PYpileRESDyn(t)(i).FReaction_XX = stringa(0)
                stress.PYpileRESDyn(t)(i).FReaction_YY = stringa(1)

                stress.PYpileRESDyn(t)(i).HReaction_XX = Math.Round(stress.PYpileRESDyn(t)(i).HReaction_XX, 8)
                stress.PYpileRESDyn(t)(i).HReaction_YY = Math.Round(stress.PYpileRESDyn(t)(i).HReaction_YY, 8)
                stress.PYpileRESDyn(t)(i).FReaction_XX = Math.Round(stress.PYpileRESDyn(t)(i).FReaction_XX, 8)
                stress.PYpileRESDyn(t)(i).FReaction_YY = Math.Round(stress.PYpileRESDyn(t)(i).FReaction_YY, 8)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If
    End Function

    ''' <summary>
    ''' Reads stressPile&lt;index&gt;.txt, one 3D element per line with twelve local end forces:
    ''' columns 0 to 5 for the first end and 6 to 11 for the second. First-end values fill entry i
    ''' and negated second-end values fill entry i + 1, so PYpileRES needs one more entry than there
    ''' are lines. Columns 3 and 9 are not read. Only moments and shears are rounded to 8 decimals;
    ''' Paxial and PaxialBot are kept as read.
    ''' </summary>
    Function getPileStressPilegroup(index As String, url As String, ByRef stress As MOD_HelicalPileResults.StressPoint)

        Dim filename As String = url & "/stressPile" & index & ".txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)

                stress.PYpileRES(i).Paxial = stringa(0)
                stress.PYpileRES(i).PaxialBot = -stringa(6)
                stress.PYpileRES(i).MBOT_XX = stringa(5)
                stress.PYpileRES(i + 1).MTOP_XX = -stringa(11)
                stress.PYpileRES(i).MBOT_YY = stringa(4)
                stress.PYpileRES(i + 1).MTOP_YY = -stringa(10)
                stress.PYpileRES(i).VBOT_XX = stringa(1)
                stress.PYpileRES(i + 1).VTOP_XX = -stringa(7)
                stress.PYpileRES(i).VBOT_YY = stringa(2)
                stress.PYpileRES(i + 1).VTOP_YY = -stringa(8)

                stress.PYpileRES(i).MBOT_XX = Math.Round(stress.PYpileRES(i).MBOT_XX, 8)
                stress.PYpileRES(i + 1).MTOP_XX = Math.Round(stress.PYpileRES(i + 1).MTOP_XX, 8)
                stress.PYpileRES(i).MBOT_YY = Math.Round(stress.PYpileRES(i).MBOT_YY, 8)
                stress.PYpileRES(i + 1).MTOP_YY = Math.Round(stress.PYpileRES(i + 1).MTOP_YY, 8)
                stress.PYpileRES(i).VBOT_XX = Math.Round(stress.PYpileRES(i).VBOT_XX, 8)
                stress.PYpileRES(i + 1).VTOP_XX = Math.Round(stress.PYpileRES(i + 1).VTOP_XX, 8)
                stress.PYpileRES(i).VBOT_YY = Math.Round(stress.PYpileRES(i).VBOT_YY, 8)
                stress.PYpileRES(i + 1).VTOP_YY = Math.Round(stress.PYpileRES(i + 1).VTOP_YY, 8)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Single-pile counterpart that reads stressPile.txt with the same twelve-column mapping, signs
    ''' and rounding.
    ''' </summary>
    Function getPileStress3dsingle(url As String, ByRef stress As MOD_HelicalPileResults.StressPoint)

        Dim filename As String = url & "/stressPile.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim stringa As String()
            Dim i As Integer = 0
            Do While sr.EndOfStream = False
                stringa = sr.ReadLine.Split({" ", "   "}, StringSplitOptions.RemoveEmptyEntries)

                stress.PYpileRES(i).Paxial = stringa(0)
                stress.PYpileRES(i).PaxialBot = -stringa(6)
                stress.PYpileRES(i).MBOT_XX = stringa(5)
                stress.PYpileRES(i + 1).MTOP_XX = -stringa(11)
                stress.PYpileRES(i).MBOT_YY = stringa(4)
                stress.PYpileRES(i + 1).MTOP_YY = -stringa(10)
                stress.PYpileRES(i).VBOT_XX = stringa(1)
                stress.PYpileRES(i + 1).VTOP_XX = -stringa(7)
                stress.PYpileRES(i).VBOT_YY = stringa(2)
                stress.PYpileRES(i + 1).VTOP_YY = -stringa(8)

                stress.PYpileRES(i).MBOT_XX = Math.Round(stress.PYpileRES(i).MBOT_XX, 8)
                stress.PYpileRES(i + 1).MTOP_XX = Math.Round(stress.PYpileRES(i + 1).MTOP_XX, 8)
                stress.PYpileRES(i).MBOT_YY = Math.Round(stress.PYpileRES(i).MBOT_YY, 8)
                stress.PYpileRES(i + 1).MTOP_YY = Math.Round(stress.PYpileRES(i + 1).MTOP_YY, 8)
                stress.PYpileRES(i).VBOT_XX = Math.Round(stress.PYpileRES(i).VBOT_XX, 8)
                stress.PYpileRES(i + 1).VTOP_XX = Math.Round(stress.PYpileRES(i + 1).VTOP_XX, 8)
                stress.PYpileRES(i).VBOT_YY = Math.Round(stress.PYpileRES(i).VBOT_YY, 8)
                stress.PYpileRES(i + 1).VTOP_YY = Math.Round(stress.PYpileRES(i + 1).VTOP_YY, 8)

                i += 1
            Loop
            sr.Dispose()

        Else
            Return Nothing

        End If

    End Function
    ''' <summary>
    ''' Reads ExitCode.txt, which the static analysis blocks write; if it has several lines, the
    ''' last one wins. When the file exists, ExitcodeP is always overwritten, even with 0, unlike
    ''' RunTcl. When it does not exist, ExitcodeP is left as passed.
    ''' </summary>
    Sub getExitCode(url As String, Optional ByRef ExitcodeP As Integer = 0)

        Dim filename As String = url & "ExitCode.txt"
        If My.Computer.FileSystem.FileExists(filename) = True Then


            Dim sr As New IO.StreamReader(filename)

            Dim exitcode As Integer
            Dim i As Integer = 0
            Do While sr.EndOfStream = False

                ' The implicit String-to-Integer conversion throws if a line is not a number.
                exitcode = sr.ReadLine
                i += 1
            Loop
            sr.Dispose()
            ExitcodeP = exitcode

            If exitcode <> 0 Then 'the system failed to converge. Lateral Analysis has not been completed.
                If HelixPile.OpenSeesOperator.SkipLateralAnalysisMessages = False Then MsgBox("Analysis Error " & exitcode & ": ''the System failed to converge. Lateral Analysis has not been completed''. ", MsgBoxStyle.Critical)
            End If

        End If
    End Sub
End Module
