' Starts external solver executables and moves results between them and this program's data.
' RunTcl and RunTclFEM start an executable from the given folder, wait for it to exit and pass on
' a nonzero exit code; getExitCode reads the code that a run leaves in EXITCODE.txt. The timer and
' record* subs write fixed label lines, with a few values taken from their arguments, to file
' number 1, which must already be open for output when they run. The get* readers parse
' space-separated text files from the same folder line by line, writing line k into element k
' (and, for the force files, also k+1) of a result array, so every array must be at least that
' long. Dynamic variants use one step index both in the file name and as the index into
' PYpileRESDyn.
Imports System.IO

Module AnalysisFileIO
    ''' <summary>
    ''' Shared by every caller of the module. It only silences the message boxes in RunTcl and
    ''' getExitCode; RunTclFEM shows its box whatever this is set to.
    ''' </summary>
    Public SuppressMessages As Boolean = False
    ''' <summary>
    ''' Runs TCL.exe file cocurrently with the main Deepex program assigning path (absFilepath), applicable arguments and working directory
    ''' </summary>
    Sub RunTcl(ByVal folderPath As String, ByVal arguments As String, Optional ByRef exitCode As Integer = 0)
        Dim tclProcess As Process
        ' The executable name is appended to folderPath with a backslash, and folderPath is also
        ' the working directory, so relative paths the solver uses resolve against the same folder
        ' that the get* readers look in. " warning_mode 1  verbose_mode 1" is appended to the
        ' caller's arguments on every run. The window style asks for no visible console.
        tclProcess = Process.Start(New ProcessStartInfo With {.FileName = folderPath + "\DeepExTCL.exe",
                                                   .Arguments = arguments + " warning_mode 1 " + " verbose_mode 1",
                                                   .WorkingDirectory = folderPath,
                                                   .WindowStyle = ProcessWindowStyle.Hidden})
        ' Blocks the calling thread until the solver exits. ExitCode can only be read once the
        ' process has exited, so this wait must come before the next line.
        tclProcess.WaitForExit()

        Dim code As Integer = tclProcess.ExitCode
        ' exitCode is written only when the process returns a nonzero code. A zero exit leaves the
        ' caller's variable as it was, so callers should set it to 0 before the call if they test
        ' it afterwards.
        If code <> 0 Then
            exitCode = code
            If Not AnalysisFileIO.SuppressMessages Then
                MsgBox("Exit code = " & code)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs TCLFEM.exe file cocurrently with the main GUI assigning path (absFilepath), applicable argumets and working directory
    ''' </summary>
    Public Sub RunTclFEM(ByVal folderPath As String, ByVal arguments As String, ByRef exitCode As Integer)
        Dim femProcess As Process
        ' Same launch as RunTcl but for the FEM executable: same extra arguments, the same folder
        ' as working directory and a hidden window.
        femProcess = Process.Start(New ProcessStartInfo With {.FileName = folderPath + "\DeepExTCLFEM.exe",
                                                   .Arguments = arguments + " warning_mode 1 " + " verbose_mode 1",
                                                   .WorkingDirectory = folderPath,
                                                   .WindowStyle = ProcessWindowStyle.Hidden})
        ' Polls HasExited in a tight loop with no sleep, so the calling thread is busy until the
        ' process ends. The exit is needed before ExitCode can be read below.
        Do
        Loop Until femProcess.HasExited
        Dim code As Integer = femProcess.ExitCode
        ' As in RunTcl, exitCode is changed only for a nonzero code. Here exitCode is a required
        ' ByRef parameter, not an optional one.
        If code <> 0 Then
            exitCode = code
            ' This message box is not gated by SuppressMessages, so it appears for any nonzero
            ' code.
            MsgBox("Exit code = " & code)

        End If

    End Sub
    ''' <summary>
    ''' This sub records anything between OpenSees.exe starts to OpenSees.exe caries out the pushover analysis. 
    ''' </summary>
    Sub opentime()
        ' Writes a single marker line to file number 1, which must already be open; no clock value
        ' is read or stored here.
        PrintLine(1, "Timer started")
    End Sub
    ''' <summary>
    ''' This sub records when the pushover certain loading adhereing to v & p ratio seizes.
    ''' </summary>
    Sub closetime()
        ' Writes three fixed marker lines to file number 1. No elapsed time is computed; the lines
        ' are labels only.
        PrintLine(1, "Timer stopped")
        PrintLine(1, "Elapsed time")
        PrintLine(1, "End of timer")
    End Sub
    ''' <summary>
    ''' This code checks whether the program is closed
    ''' </summary>
    Sub CheckifClosed(ByVal processName As Object)
        ' Starts True so the While body runs at least once. Each pass clears it and sets it again
        ' only if the current scan finds a match, so the loop returns only after one full scan
        ' finds no matching process.
        Dim isOpen As Boolean = True
        While isOpen
            isOpen = False
            Dim thisApplication As Object
            ' Binds to the local WMI service on every pass, so each scan sees the current process
            ' list. The object is late-bound, so ExecQuery and Name are resolved at run time.
            thisApplication = GetObject("winmgmts:")
            If Environment.Is64BitOperatingSystem Then
                ' Scans every running process, and the Exit For stops at the first match. The loop
                ' then starts a fresh scan with no pause between passes.
                For Each proc As Object In thisApplication.ExecQuery("Select * from Win32_Process")
                    ' InStr returning 1 means the upper-cased process name starts with
                    ' processName. processName itself is not upper-cased, so under binary
                    ' comparison it must be passed in upper case to match; for example "TCL"
                    ' matches both "TCL.EXE" and "TCLFEM.EXE".
                    If InStr(UCase(proc.Name), processName) = 1 Then
                        isOpen = True
                        Exit For
                    End If
                Next
            Else
                For Each proc As Object In thisApplication.ExecQuery("Select * from Win32_Process")
                    If InStr(UCase(proc.Name), processName) = 1 Then
                        isOpen = True
                        Exit For
                    End If
                Next
            End If
        End While
    End Sub
    ''' <summary>
    ''' This sub records status of the static analysis. is it converged or not?
    ''' </summary>
    Public Sub recordStaticANalysis(ByRef isConverged As Boolean, ByRef acceleration As Double)
        Dim Pushoverconvergrate As String = "the g no convergence"
        ' acceleration is divided by 9.81 to express it in g, and the Double is stored in a String
        ' by implicit conversion. For example 4.905 gives 0.5 and the line "Static Analysis is
        ' converged at 0.5 g".
        If isConverged = True Then
            Pushoverconvergrate = acceleration / 9.81
            PrintLine(1, "Static Analysis is converged at " & Pushoverconvergrate & " g")
        Else
            PrintLine(1, "Static Analysis is not converged.")
        End If
        ' From here on the same fixed labels are written whether or not the analysis converged.
        ' Only the first line above depends on the arguments.
        PrintLine(1, "TXT file of the static analysis")
        PrintLine(1, "convergence rate of static analysis")
        PrintLine(1, "static analysis code")
        PrintLine(1, "current static analysis result")
        PrintLine(1, "END TXT of the static analysis")
        PrintLine(1, "TXT file of the reactions of fixed nodes")
        PrintLine(1, "reactions file name")
        PrintLine(1, "\displ")
        PrintLine(1, "End TXT file of the reactions of fixed nodes")
        PrintLine(1, "TXT file of the result of all points")
        PrintLine(1, "result file of edit spring")
        PrintLine(1, "END TXT of the result of all points")
        PrintLine(1, "TXT file of the displacements")
        PrintLine(1, "TXT file of the result of all points")
        PrintLine(1, "EndTXT file of the displacements")
        PrintLine(1, "TXT file of the forces")
        PrintLine(1, "TXT file of the displacements")
        PrintLine(1, "forces file name")
        PrintLine(1, "forces file name")
        PrintLine(1, "EndTXT file of the forces")
        PrintLine(1, "TXT file of the eigen values")
        PrintLine(1, "eigen values file name")
        PrintLine(1, "EndTXT file of the eigen values")
    End Sub
    ''' <summary>
    ''' This sub records status of the static analysis. is it converged or not
    ''' </summary>
    Public Sub recordStaticANalysisFullFEM(ByRef isConverged As Boolean, ByRef acceleration As Double, ByRef stepCount As Integer)
        ' Receives the Double quotient through implicit conversion, as in recordStaticANalysis. It
        ' is used in both convergence blocks below.
        Dim Pushoverconvergrate As String
        ' The convergence line is written here and again after the loading-step labels, each time
        ' with the same acceleration / 9.81 value.
        If isConverged = True Then
            Pushoverconvergrate = acceleration / 9.81
            PrintLine(1, "recordStaticANalysisFullFEM " & Pushoverconvergrate & " g")
        Else
            PrintLine(1, "Static Analysis is not converged.")
        End If
        PrintLine(1, "SET TXT file of the static analysis")
        PrintLine(1, "fullfem txt files.")
        PrintLine(1, "fullfem analysis settings")
        PrintLine(1, "time step settings")
        ' Writes the reciprocal of stepCount as the initial step size. For example stepCount 4
        ' gives 0.25. Because 1.0 is a Double, a stepCount of 0 yields an infinite value in the
        ' text rather than an exception.
        PrintLine(1, "initial time step for fullfem main analysis is " & 1.0 / stepCount)

        PrintLine(1, "recordloop")

        ' Writes one more than stepCount. For example stepCount 4 produces "number of model stage
        ' loading step 5 .".
        PrintLine(1, "number of model stage loading step " & (stepCount + 1) & " .")

        PrintLine(1, "recordstaticanalysisfullfem")
        PrintLine(1, "SET TXT file of the loading steps")
        PrintLine(1, "ENDTXT file of the loading steps")
        ' Repeats the same test and message as at the top. Only the punctuation differs: "g." when
        ' converged and "!" when not.
        If isConverged = True Then
            Pushoverconvergrate = acceleration / 9.81
            PrintLine(1, "recordStaticANalysisFullFEM " & Pushoverconvergrate & " g.")
        Else
            PrintLine(1, "Static Analysis is not converged!")
        End If

        ' The remaining lines are fixed labels independent of the arguments; nothing after this
        ' point reads isConverged, acceleration or stepCount.
        PrintLine(1, "ENDTXT file of the static analysis")

        PrintLine(1, "SET TXT file of the reactions of fixed nodes")

        PrintLine(1, "ENDTXT file of the loading steps")

        PrintLine(1, "endtxt file of the reacitons of fixed nodes")

        PrintLine(1, "SET TXT file of the result of all points above ground in displacement controlled mode")

        PrintLine(1, "SET TXT file of the reactions of fixed nodes")

        PrintLine(1, "ENDTXT file of all points nonlinear results")

        PrintLine(1, "ENDTXT file of all points nonlinear results")

        PrintLine(1, "SET TXT file of the pile groups results")

        PrintLine(1, "pile groups results file name")

        PrintLine(1, "ENDTXT file of the pile groups results")

        PrintLine(1, "end recordfullfem ")

    End Sub
    ''' <summary>
    ''' This sub records status of the Pushover analysis.
    ''' </summary>
    Public Sub recordPushoverANalysis(ByVal resultFile As Object, ByVal rateFile As Object, ByVal firstValue As Object, ByVal secondValue As Object, ByVal options As Object)
        ' resultFile and rateFile are Objects joined with &, so any value that converts to text
        ' works. A Nothing argument contributes an empty string, leaving the label without a name.
        PrintLine(1, "TXT file of the pushover Result of: " & resultFile)
        PrintLine(1, "TXT file of the convergence rate of Result of: " & rateFile)
        PrintLine(1, "record Pushover ANalysis Pushover/ static")
        PrintLine(1, "end record Pushover ANalysis Pushover/ static")
        PrintLine(1, "dispXY")
        PrintLine(1, "FORCE")
        PrintLine(1, "displacements")
        PrintLine(1, "")
        PrintLine(1, "reactions")
        PrintLine(1, "record Pushover deformation rotation stress strain")
        PrintLine(1, "rotation")
        PrintLine(1, "")
        ' These three numeric values are written as literal text lines; nothing in this program
        ' computes or reads them back here.
        PrintLine(1, "180")
        PrintLine(1, "0.7853981634")
        PrintLine(1, "3.926990817e-4")
        PrintLine(1, "end record Pushover deformation rotation stress strain")
        PrintLine(1, "record Pushover element rotation displacement stress strain")
        PrintLine(1, "rotation for x y ")
        PrintLine(1, "displacement of all piles")
        PrintLine(1, "time history of all piles")
        PrintLine(1, "all element stress results")
        PrintLine(1, "stress results")
        PrintLine(1, "")
        PrintLine(1, "stress z ")
        PrintLine(1, "corrosion")
        PrintLine(1, "cover degradation ")
        PrintLine(1, "concrete modification factor ")
        PrintLine(1, "stress y")
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        PrintLine(1, "reaction")
        PrintLine(1, "record reactions")
        PrintLine(1, "end record reaction")
        PrintLine(1, "force")
        PrintLine(1, "disp")
        PrintLine(1, "displacement")
        PrintLine(1, "end displacement")
        PrintLine(1, "displacement")
        PrintLine(1, "force reaction")
        PrintLine(1, "disp reaction")
        PrintLine(1, "force")
        PrintLine(1, "displacement reaction")
        PrintLine(1, "end displacement reaction")
        PrintLine(1, "rotation")
        PrintLine(1, "displacement")
        PrintLine(1, "stressstrain")
        PrintLine(1, "StrainofAllPointsUnderground")
        PrintLine(1, "end displacement reaction")
        PrintLine(1, "rotation")
        PrintLine(1, "displacement")
        PrintLine(1, "all Piles coordination")
        PrintLine(1, "force")
        PrintLine(1, "end displacement reaction")
        PrintLine(1, "rotation")
        PrintLine(1, "displacement")
        PrintLine(1, "END of record time")
        PrintLine(1, "Begin of record time")
        PrintLine(1, "Begin of record time")
        ' Written as a plain text line. The expression in it is not evaluated by this program.
        PrintLine(1, "returntime istep iisduration td = begtime + 1")
        PrintLine(1, "DURINGELAPSEDTIME")
        ' Joins the two values with " - " and no space after "force". For example 3 and 7 give
        ' "force3 - 7 ;".
        PrintLine(1, "force" & firstValue & " - " & secondValue & " ;")
        ' Lines of this form are output text only; nothing here runs them.
        PrintLine(1, "pyops.reactions()")
        PrintLine(1, "rotation")
        PrintLine(1, "jnt_reaction = pd.DataFrame(pyops.nodeReaction(jnt.ToArray))")
        PrintLine(1, "SET TXT file of the result of rotation translation and reaction of joints")
        PrintLine(1, "SET TXT file of the result of reaction of joints")
        PrintLine(1, "")

    End Sub
    ''' <summary>
    ''' This sub records status of the 3d Pushover analysis.
    ''' </summary>
    Public Sub recordPushoverANalysis3D(ByVal resultFile As Object, ByVal rateFile As Object, ByVal firstValue As Object, ByVal secondValue As Object, ByVal options As Object, ByVal recordMode As Object, ByVal clockwise As Object, ByVal firstAngle As Object)
        ' Same opening two lines as recordPushoverANalysis, with the names of the result and rate
        ' files joined in.
        PrintLine(1, "TXT file of the pushover Result of: " & resultFile)
        PrintLine(1, "TXT file of the convergence rate of Result of: " & rateFile)
        PrintLine(1, "record Pushover ANalysis")
        PrintLine(1, "end record Pushover ANalysis")
        PrintLine(1, "record Pushover deformation rotation stress strain")
        PrintLine(1, "record Pushover element rotation displacement stress strain")
        PrintLine(1, "ERROR:set tab_soil to the previous one")
        PrintLine(1, "")
        PrintLine(1, "All Elements stress and strain")
        ' recordMode is late-bound and compared with the integers 0, 1 and 2. Any other value, or
        ' one that does not compare equal to these, writes no line at this point.
        If recordMode = 1 Then
            PrintLine(1, "record Pushover deformation between opensees and ABAQUS of soil structure interface only least Y")
        ElseIf recordMode = 0 Then
            PrintLine(1, "record Pushover deformation between opensees and ABAQUS of soil structure interface")
        ElseIf recordMode = 2 Then
            PrintLine(1, " - ")
        End If
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        PrintLine(1, "")
        PrintLine(1, "end record Pushover deformation between pushover and fullfem stress strain")
        PrintLine(1, "record reaction")
        PrintLine(1, "end record reaction")
        PrintLine(1, "force")
        PrintLine(1, "displacement")
        PrintLine(1, "displacementcontrolNode")
        PrintLine(1, "End displacementcontrolNode")
        ' clockwise is late-bound and compared with True. Only the clockwise branch reads
        ' firstAngle.
        If clockwise = True Then

            ' Divides firstAngle by 34 and writes the quotient. For example 68 gives 2, producing
            ' "...angle is 2that piles..." because no space precedes "that".
            Dim FirstElAng As Double = firstAngle / 34

            PrintLine(1, "in the first element angle is " & FirstElAng & "that piles starts from y positive axis with clockwise rotation")
        Else

            PrintLine(1, "in which case the piles starts from y positive axis with anticlockwise rotation")

        End If
        PrintLine(1, "Record the displacement of beam nodes")
        PrintLine(1, "end Record displacement of all beam nodes")
        PrintLine(1, "")
        PrintLine(1, "Shear Strain of Soil")
        PrintLine(1, "End Shear Strain of Soil")
        PrintLine(1, "pyops.nodeDisp")
        PrintLine(1, "pye")
        PrintLine(1, "displacement cap")
        PrintLine(1, "force from bottom ")
        PrintLine(1, "pyops.nodeReaction")
        PrintLine(1, "SET TXT file of the result of rotation translation and reaction of joints")
        PrintLine(1, "SET TXT file of the result of reaction of joints")
        PrintLine(1, "SET TXT file of the displacement")
        PrintLine(1, "SET TXT file of the displacement reaction")
        PrintLine(1, "End TXT file of the reactions and Records of beam nodes")
        PrintLine(1, "corrosion")
        PrintLine(1, "End TXT file of the reactions and Records of beam nodes")
        PrintLine(1, "all all D3 beam node Each solid soil all")
        PrintLine(1, "end all D3 beam node Each solid soil all")
        PrintLine(1, "SET TXT file of the displacement")
        PrintLine(1, "end record time")
        PrintLine(1, "Begin of record time")
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        PrintLine(1, "End TXT file of the reactions and Records of beam nodes")
        ' Same fixed timing label lines as in the 2D pushover record, written here as plain text.
        PrintLine(1, "returntime istep iisduration td = begtime + 1")
        PrintLine(1, "DURINGELAPSEDTIME")
        PrintLine(1, "Begin of record time")
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        PrintLine(1, "End TXT file of the reactions and Records of beam nodes")
        PrintLine(1, "pyops.reactions()")
        PrintLine(1, "SET TXT file of the displacement")
        PrintLine(1, "Begin of record time")
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        PrintLine(1, "End TXT file of the reactions and Records of beam nodes")
        PrintLine(1, "jnt_reaction = pd.DataFrame(pye)")
        PrintLine(1, "SET TXT file of the strain of over Group in displacement control node")
        PrintLine(1, "SET TXT file of the strain of over Group in displacement control node")
        PrintLine(1, "SET TXT file of the strain of under Group in displacement control node")
        PrintLine(1, "displacement result of beam nodes")
        ' Joins firstValue and secondValue with " / ". For example 5 and 2 give "disp result of
        ' Solid5 / 2 .".
        PrintLine(1, "disp result of Solid" & firstValue & " / " & secondValue & " .")
        PrintLine(1, "strain result of single pile")
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        PrintLine(1, "disp result of single pile")
        PrintLine(1, "records displacement and time of piles")
        PrintLine(1, "End record time")
        PrintLine(1, "")
    End Sub
    ''' <summary>
    ''' This sub records status of the pushover analysis on pilegroup
    ''' </summary>
    Public Sub recordPushoverANalysisPilegroup(ByVal resultFile As Object, ByVal rateFile As Object, ByVal firstValue As Object, ByVal recordMode As Object, ByVal options As Object, ByVal extra As Object)
        ' Opens with the same two file-name lines as the other pushover records.
        PrintLine(1, "TXT file of the pushover Result of: " & resultFile)
        PrintLine(1, "TXT file of the convergence rate of Result of: " & rateFile)
        PrintLine(1, "record Pushover ANalysis")
        PrintLine(1, "end record Pushover ANalysis")
        PrintLine(1, "record Pushover deformation rotation stress strain")
        PrintLine(1, "record Pushover element rotation displacement stress strain")
        PrintLine(1, "end record Pushover deformation rotation stress strain")
        PrintLine(1, "")
        PrintLine(1, "end record Pushover element rotation displacement stress strain")
        ' recordMode selects one of six label lines for the values 0 to 5. Any other value writes
        ' nothing here, and the lines that follow are written in every case.
        If (recordMode = 1) Then
            PrintLine(1, "record Pushover deformation between opensees and ABAQUS of soil structure interface only least Y")
        ElseIf (recordMode = 0) Then
            PrintLine(1, "record Pushover deformation rotation stress straiPK")
        ElseIf (recordMode = 2) Then
            PrintLine(1, "record Pushover element of soil mind")
        ElseIf (recordMode = 3) Then
            PrintLine(1, "record Pushover deformation between opensees and ABAQUS of soil structure interface and between FullFEM analysis stress strain")
        ElseIf (recordMode = 4) Then
            PrintLine(1, "record Pushover deformation rotation stress strain and results of soil")
        ElseIf (recordMode = 5) Then
            PrintLine(1, "record Pushover deformation rotation stress strain and results for the second stage of analysis")
        End If
        ' Everything from here to the end is fixed text; firstValue, options and extra are not
        ' read by this sub.
        PrintLine(1, "record reaction")
        PrintLine(1, "")
        PrintLine(1, "")
        PrintLine(1, "beam reaction")
        PrintLine(1, "await disp")
        PrintLine(1, "record soil condition ")
        PrintLine(1, "displacement result of beamnodes")
        PrintLine(1, "rotation result of beamnodes")
        PrintLine(1, "stress strain all results of element")
        PrintLine(1, "soilpyy")
        PrintLine(1, "soilpyz")
        PrintLine(1, "soiltzpinch")
        PrintLine(1, "soiltxpinch")
        PrintLine(1, "soilqpinch")
        PrintLine(1, "end record soil condition")
        PrintLine(1, "record time")
        PrintLine(1, "integeriz beginning and ends time")
        PrintLine(1, "soil and structure analysis is Complete")
        PrintLine(1, "at time = ")
        PrintLine(1, "returntime istep iisduration td = begtime + 1")
        PrintLine(1, "at time = ")
        PrintLine(1, "number of model stage loading step ")
        PrintLine(1, "DURINGELAPSEDTIME")
        PrintLine(1, "integeriz beginning and ends time")
        PrintLine(1, "tests results of joints")
        PrintLine(1, "records all stress and strain results of elements and coordinated of both soild and pilegroups")
        PrintLine(1, "record reaction")
        PrintLine(1, "at time = ")
        PrintLine(1, "records the elapsedelements for one analysis and store the result in time history for latter processing and prepare for the next analysis")
        PrintLine(1, "records displacement and time solid elements")
        PrintLine(1, "records all stress and strain results of elements and coordinated of both soild and pilegroups")
        PrintLine(1, "record reaction")
        PrintLine(1, "at time = ")
        PrintLine(1, "records displacement and time piles")
        PrintLine(1, "integeriz beginning and ends time")
        PrintLine(1, "records all stress and strain results of elements and coordinated of both soild and pilegroups")
        PrintLine(1, "record reaction")
        PrintLine(1, "at time = ")
        PrintLine(1, "records displacement and time beam")
        PrintLine(1, "deletecontent")
        PrintLine(1, "deletecontent")
        PrintLine(1, "easement of textbelt foe several loading piles and several loading points in ground")
        PrintLine(1, "elementloadpile")
        PrintLine(1, "end record time")
        PrintLine(1, "")
    End Sub
    ''' <summary>
    ''' This sub retreives displacements of a pile.
    ''' </summary>
    Public Sub getDisplacements(ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByVal angle As Single)
        ' The file is read only if it exists; when it is missing, result is left unchanged and no
        ' error is raised.
        Dim s As String = folderPath & "\DYdisplacements.txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                ' The separator list includes a single space and empty entries are removed, so any
                ' run of spaces acts as one separator. Tabs are not separators, and a line with
                ' fewer than three tokens fails on the index below.
                parts = line.Split(New String() {"               ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Exact Single comparison. An angle of 0 takes the direct copy, and any other
                ' value goes through the rotation below.
                If angle = 0 Then
                    ' Line k fills PYpileRES(k). The columns are DX, DZ, RY in that order, and the
                    ' file must not have more lines than the array has elements.
                    result.PYpileRES(display).DX = CDbl(parts(0))
                    result.PYpileRES(display).DZ = CDbl(parts(1))
                    result.PYpileRES(display).RY = CDbl(parts(2))
                    ' Both translations are multiplied by GeneralInfo.z. RY is stored as read,
                    ' without scaling.
                    result.PYpileRES(display).DX *= MOD_3D_Project.GeneralInfo.z
                    result.PYpileRES(display).DZ *= MOD_3D_Project.GeneralInfo.z
                    display += 1
                Else
                    ' Rotates the (DX, DZ) pair by -2 × angle degrees. For example angle 45 gives
                    ' -90°, cos 0 and sin -1, so DX = -column1 and DZ = column0. The result is
                    ' then scaled by GeneralInfo.z like the unrotated case.
                    result.PYpileRES(display).DX = CDbl(parts(0)) * Math.Cos(angle * (-2) * Math.PI / 180) + CDbl(parts(1)) * Math.Sin(angle * (-2) * Math.PI / 180)
                    result.PYpileRES(display).DZ = CDbl(parts(1)) * Math.Cos(angle * (-2) * Math.PI / 180) - CDbl(parts(0)) * Math.Sin(angle * (-2) * Math.PI / 180)
                    result.PYpileRES(display).RY = CDbl(parts(2))
                    result.PYpileRES(display).DX *= MOD_3D_Project.GeneralInfo.z
                    result.PYpileRES(display).DZ *= MOD_3D_Project.GeneralInfo.z
                    display += 1
                End If
            End While
            ' Closes the file so the solver can overwrite it on its next run.
            reader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' This sub retreives stress and strain of a pile.
    ''' </summary>
    Public Function getPYstress(ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of HelixPile.meshNodePY))
        ' The Function has no As clause, so it returns Object. This local is either set to Nothing
        ' or left at its default, so every return is Nothing; the parsed values reach the caller
        ' only through result.
        Dim rezullst As Object
        Dim s As String = folderPath & "\Apress.txt"
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                ' Any run of spaces splits tokens. Only the first token of each line is read.
                parts = line.Split(New String() {"      ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Stores the force both divided by the matching node's ProjectionLength and
                ' unchanged. For example 12 with a length of 0.5 gives HReaction_XX 24 and
                ' FReaction_XX 12. nodes needs at least as many entries as the file has lines.
                result.PYpileRES(display).HReaction_XX = CDbl(parts(0)) / nodes(display).ProjectionLength
                result.PYpileRES(display).FReaction_XX = CDbl(parts(0))
                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives the stress of the pile.
    ''' </summary>
    Public Function getPileStress(ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint)
        Dim rezullst As Object
        ' Reads Massres.txt. The caller gets Nothing back whether or not the file exists; the
        ' values land in result.
        Dim s As String = folderPath & "\Massres.txt"
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"      ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Each line carries six values for one element. Columns 0 to 2 go to element k,
                ' and columns 4 and 5, negated, go to the top of element k+1. For example the line
                ' "10 2 3 -10 -2 -3" sets Paxial 10, PaxialBot 10, VBOT 2 and MBOT 3 on element k,
                ' and VTOP 2 and MTOP 3 on element k+1.
                result.PYpileRES(display).Paxial = CDbl(parts(0))
                result.PYpileRES(display).PaxialBot = -CDbl(parts(3))
                result.PYpileRES(display).MBOT_XX = CDbl(parts(2))
                ' Writing to display + 1 means PYpileRES needs one more element than the file has
                ' lines. On each line the top values of the next element are set before that
                ' element's own line is read.
                result.PYpileRES(display + 1).MTOP_XX = -CDbl(parts(5))

                result.PYpileRES(display).VBOT_XX = CDbl(parts(1))
                result.PYpileRES(display + 1).VTOP_XX = -CDbl(parts(4))
                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retrives the plastic force/plastic moment ratio in different depth for a strain controlled pile. 
    ''' </summary>
    Public Sub getPushoverFY(ByVal folderPath As String, ByRef points() As MOD_HelicalPileResults.LateralPilePushOverResult, Optional ByVal mode As Integer = 0)
        ' The force file must exist for anything to be read. When it is missing, points is left
        ' untouched and no displ files are opened.
        Dim s As String = folderPath & "\force.txt"
        Dim parts() As String
        Dim display As Integer
        If My.Computer.FileSystem.FileExists(s) Then
            Dim forceReader As StreamReader = New StreamReader(s)
            display = 0
            While Not forceReader.EndOfStream
                Dim line As String = forceReader.ReadLine()
                parts = line.Split(New String() {"       ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Line k fills points(k). Column 0 is stored as Fx, and column 1 is divided by
                ' GeneralInfo.x before being stored as DX.
                points(display).Fx = CDbl(parts(0))
                points(display).DX = CDbl(parts(1)) / MOD_3D_Project.GeneralInfo.x
                ' The count of force lines limits how many displ files are read below.
                display += 1
            End While
            forceReader.Dispose()
            Dim firstColumn As Integer
            Dim secondColumn As Integer
            ' Selects the two columns of each displ line that are searched for the largest moment.
            ' Any mode other than 0 or 1 leaves both indexes at their default 0, so column 0 is
            ' searched twice.
            If mode = 0 Then
                firstColumn = 5
                secondColumn = 11
            ElseIf mode = 1 Then
                firstColumn = 4
                secondColumn = 10
            End If
            ' Files are numbered from 1, so displ1.txt maps to points(0). The upper bound is the
            ' smaller of the array length and the force line count.
            For i As Integer = 1 To Math.Min(points.Length, display)
                ' Builds the name from the loop index, for example i = 3 gives
                ' folderPath\displ3.txt.
                s = folderPath & "\displ" & CStr(i) & ".txt"
                ' Unlike the force file, each displ file is opened without an existence check, and
                ' StreamReader throws FileNotFoundException if one is missing.
                Dim displReader As StreamReader = New StreamReader(s)
                ' Starts at 0, so an empty displ file stores M = 0 for that point.
                Dim maxMoment As Single = 0
                While Not displReader.EndOfStream
                    Dim line As String = displReader.ReadLine()
                    parts = line.Split(New String() {"       ", " "}, StringSplitOptions.RemoveEmptyEntries)
                    ' Keeps the value with the largest magnitude but with its sign. For example
                    ' column values 3, -7 and 5 leave maxMoment at -7. Values are parsed as
                    ' Single, so precision is lower than the Double readers.
                    If Math.Abs(CSng(parts(firstColumn))) > Math.Abs(maxMoment) Then
                        maxMoment = CSng(parts(firstColumn))
                    End If
                    If Math.Abs(CSng(parts(secondColumn))) > Math.Abs(maxMoment) Then
                        maxMoment = CSng(parts(secondColumn))
                    End If
                End While
                points(i - 1).M = maxMoment
                displReader.Dispose()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills the deformation plot's moment and load series from pileshearresult.txt, column 0 into
    ''' Moment and column 1 into Load, one entry per line. When the file is missing the plot is left
    ''' as it was. When it exists, both series are cleared first so repeated calls replace rather
    ''' than append.
    ''' </summary>
    Public Sub getPushoverFYpilegroup(ByVal folderPath As String, ByRef plot As DeformationPlotHelpers.DeformationPlot, Optional ByVal mode As Integer = 0)
        Dim s As String = folderPath & "\pileshearresult.txt"

        If My.Computer.FileSystem.FileExists(s) Then

            Dim reader As StreamReader = New StreamReader(s)
            Dim parts() As String
            Dim display As Integer = 0
            With plot

                .Moment.Clear()
                .Load.Clear()
            End With
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"    ", " "}, StringSplitOptions.RemoveEmptyEntries)
                plot.Moment.Add(CDbl(parts(0)))
                plot.Load.Add(CDbl(parts(1)))
                display += 1
            End While
            reader.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' This sub retreives Displacements of the pilegroup.
    ''' </summary>
    Public Sub getDisplacementsPilegroup(ByVal prefix As String, ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByVal angle As Single, Optional ByVal offset As Single = 0)
        ' prefix is placed between the folder and "Loaddisp.txt". For example prefix "G2" reads
        ' folderPath\G2Loaddisp.txt.
        Dim s As String = folderPath & "\" & prefix & "Loaddisp.txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"       ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Line k fills PYpileRES(k) with six values. Translations come from columns 0 to 2
                ' and rotations from columns 3 to 5.
                result.PYpileRES(display).DX = CDbl(parts(0))
                result.PYpileRES(display).DY = CDbl(parts(1))
                result.PYpileRES(display).DZ = CDbl(parts(2))
                ' RX is taken from column 4 and RY from column 3, so the rotation columns are not
                ' in the same order as the translations. Keep this mapping when the solver output
                ' layout changes.
                result.PYpileRES(display).RX = CDbl(parts(4))
                result.PYpileRES(display).RY = CDbl(parts(3))
                result.PYpileRES(display).RZ = CDbl(parts(5))
                ' Translations are rounded to 12 decimals before being scaled by GeneralInfo.z.
                ' Rotations are neither rounded nor scaled.
                result.PYpileRES(display).DX = Math.Round(result.PYpileRES(display).DX, 12)
                result.PYpileRES(display).DY = Math.Round(result.PYpileRES(display).DY, 12)
                result.PYpileRES(display).DZ = Math.Round(result.PYpileRES(display).DZ, 12)
                result.PYpileRES(display).DX *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRES(display).DY *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRES(display).DZ *= MOD_3D_Project.GeneralInfo.z
                display += 1
            End While
            reader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' This sub retreivess eigen values diplacements for pile groups.
    ''' </summary>
    Public Sub getDisplacementsPilegroupEigen(ByVal prefix As String, ByRef modeNumber As Integer, ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByVal angle As Single, Optional ByVal offset As Single = 0)
        ' The mode number leads the file name and prefix follows it. For example modeNumber 2 and
        ' prefix "G1" read folderPath\2EigendispmodeG1.txt.
        Dim s As String = folderPath & "\" & CStr(modeNumber) & "Eigendispmode" & prefix & ".txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"        ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Stores into slot modeNumber - 1 of each node's eigen arrays, so mode 1 uses
                ' index 0. Those arrays must already hold at least modeNumber entries.
                result.PYpileRES(display).DxEigen(modeNumber - 1) = CDbl(parts(0))
                result.PYpileRES(display).DyEigen(modeNumber - 1) = CDbl(parts(1))
                result.PYpileRES(display).DzEigen(modeNumber - 1) = CDbl(parts(2))
                ' The eigen shapes are rounded to 12 decimals but, unlike the displacement
                ' readers, not multiplied by GeneralInfo.z.
                result.PYpileRES(display).DxEigen(modeNumber - 1) = Math.Round(result.PYpileRES(display).DxEigen(modeNumber - 1), 12)
                result.PYpileRES(display).DyEigen(modeNumber - 1) = Math.Round(result.PYpileRES(display).DyEigen(modeNumber - 1), 12)
                result.PYpileRES(display).DzEigen(modeNumber - 1) = Math.Round(result.PYpileRES(display).DzEigen(modeNumber - 1), 12)
                display += 1
            End While
            reader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' This sub retreives displacements of a single pile in 3d analysis.
    ''' </summary>
    Public Sub getDisplacements3dsingle(ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByVal angle As Single)
        ' Same six-column layout, swapped rotation columns, rounding and z scaling as
        ' getDisplacementsPilegroup, but read from Loaddisp.txt with no prefix.
        Dim s As String = folderPath & "\Loaddisp.txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"                   ", " "}, StringSplitOptions.RemoveEmptyEntries)
                result.PYpileRES(display).DX = CDbl(parts(0))
                result.PYpileRES(display).DY = CDbl(parts(1))
                result.PYpileRES(display).DZ = CDbl(parts(2))
                result.PYpileRES(display).RX = CDbl(parts(4))
                result.PYpileRES(display).RY = CDbl(parts(3))
                result.PYpileRES(display).RZ = CDbl(parts(5))
                result.PYpileRES(display).DX = Math.Round(result.PYpileRES(display).DX, 12)
                result.PYpileRES(display).DY = Math.Round(result.PYpileRES(display).DY, 12)
                result.PYpileRES(display).DZ = Math.Round(result.PYpileRES(display).DZ, 12)
                result.PYpileRES(display).DX *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRES(display).DY *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRES(display).DZ *= MOD_3D_Project.GeneralInfo.z
                display += 1
            End While
            reader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' This sub retreives displacement for dynamic analysis for a single pile in 3d.
    ''' </summary>
    Public Sub getDisplacements3dsingleDyna(ByVal folderPath As String, ByRef stepIndex As Integer, ByRef result As MOD_HelicalPileResults.StressPoint, ByVal angle As Single)
        ' stepIndex sets both the file suffix and the outer index of PYpileRESDyn. For example
        ' step 3 reads DyLoaddisp3.txt into PYpileRESDyn(3).
        Dim s As String = folderPath & "\DyLoaddisp" & CStr(stepIndex) & ".txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"                ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' PYpileRESDyn(stepIndex) must already exist and be long enough for every line in
                ' the file.
                result.PYpileRESDyn(stepIndex)(display).DX = CDbl(parts(0))
                result.PYpileRESDyn(stepIndex)(display).DY = CDbl(parts(1))
                result.PYpileRESDyn(stepIndex)(display).DZ = CDbl(parts(2))
                ' Same column mapping as the static readers: RX from column 4, RY from column 3,
                ' RZ from column 5.
                result.PYpileRESDyn(stepIndex)(display).RX = CDbl(parts(4))
                result.PYpileRESDyn(stepIndex)(display).RY = CDbl(parts(3))
                result.PYpileRESDyn(stepIndex)(display).RZ = CDbl(parts(5))
                result.PYpileRESDyn(stepIndex)(display).DX = Math.Round(result.PYpileRESDyn(stepIndex)(display).DX, 12)
                result.PYpileRESDyn(stepIndex)(display).DY = Math.Round(result.PYpileRESDyn(stepIndex)(display).DY, 12)
                result.PYpileRESDyn(stepIndex)(display).DZ = Math.Round(result.PYpileRESDyn(stepIndex)(display).DZ, 12)
                result.PYpileRESDyn(stepIndex)(display).DX *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRESDyn(stepIndex)(display).DY *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRESDyn(stepIndex)(display).DZ *= MOD_3D_Project.GeneralInfo.z
                display += 1
            End While
            reader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' This sub retreives displacements of a group of piles in dynamic analysis.
    ''' </summary>
    Public Sub getDisplacementsgroupDyna(ByVal folderPath As String, ByRef prefix As String, ByRef stepIndex As Integer, ByRef result As MOD_HelicalPileResults.StressPoint, ByVal angle As Single)
        ' The file name combines prefix, "LoadDyna" and the step number. For example prefix "G1"
        ' and step 2 read folderPath\G1LoadDyna2.txt, and the values go to PYpileRESDyn(2).
        Dim s As String = folderPath & "\" & prefix & "LoadDyna" & CStr(stepIndex) & ".txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            Dim parts As String()
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"         ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Same parse, rounding and z scaling as getDisplacements3dsingleDyna; only the
                ' file name differs.
                result.PYpileRESDyn(stepIndex)(display).DX = CDbl(parts(0))
                result.PYpileRESDyn(stepIndex)(display).DY = CDbl(parts(1))
                result.PYpileRESDyn(stepIndex)(display).DZ = CDbl(parts(2))
                result.PYpileRESDyn(stepIndex)(display).RX = CDbl(parts(4))
                result.PYpileRESDyn(stepIndex)(display).RY = CDbl(parts(3))
                result.PYpileRESDyn(stepIndex)(display).RZ = CDbl(parts(5))
                result.PYpileRESDyn(stepIndex)(display).DX = Math.Round(result.PYpileRESDyn(stepIndex)(display).DX, 12)
                result.PYpileRESDyn(stepIndex)(display).DY = Math.Round(result.PYpileRESDyn(stepIndex)(display).DY, 12)
                result.PYpileRESDyn(stepIndex)(display).DZ = Math.Round(result.PYpileRESDyn(stepIndex)(display).DZ, 12)
                result.PYpileRESDyn(stepIndex)(display).DX *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRESDyn(stepIndex)(display).DY *= MOD_3D_Project.GeneralInfo.z
                result.PYpileRESDyn(stepIndex)(display).DZ *= MOD_3D_Project.GeneralInfo.z
                display += 1
            End While
            reader.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' This sub retreives strain and stress of a pilegroup.
    ''' </summary>
    Public Function getPYstressPilegroup(ByVal prefix As String, ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of HelixPile.meshNodePY))
        Dim rezullst As Object
        ' For example prefix "G1" reads folderPath\G1AppPress.txt. Whether or not the file exists,
        ' the return value is Nothing.
        Dim s As String = folderPath & "\" & prefix & "AppPress.txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"        ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Two force columns, X and Y, are each divided by the node's ProjectionLength. For
                ' example 6 and -3 with a length of 2 give per-length values 3 and -1.5, while the
                ' raw forces 6 and -3 are also kept.
                result.PYpileRES(display).HReaction_XX = CDbl(parts(0)) / nodes(display).ProjectionLength

                result.PYpileRES(display).HReaction_YY = CDbl(parts(1)) / nodes(display).ProjectionLength


                result.PYpileRES(display).FReaction_XX = CDbl(parts(0))
                result.PYpileRES(display).FReaction_YY = CDbl(parts(1))
                ' Rounding to 8 decimals comes after the division, so the stored per-length values
                ' are the rounded quotients.
                result.PYpileRES(display).HReaction_XX = Math.Round(result.PYpileRES(display).HReaction_XX, 8)
                result.PYpileRES(display).HReaction_YY = Math.Round(result.PYpileRES(display).HReaction_YY, 8)
                result.PYpileRES(display).FReaction_XX = Math.Round(result.PYpileRES(display).FReaction_XX, 8)
                result.PYpileRES(display).FReaction_YY = Math.Round(result.PYpileRES(display).FReaction_YY, 8)
                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives strain and stress of a single pile in 3d analysis.
    ''' </summary>
    Public Function getPYstress3dsingle(ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of HelixPile.meshNodePY))
        Dim rezullst As Object
        ' Same two-column parse, division and rounding as getPYstressPilegroup, read from
        ' App_pre.txt without a prefix.
        Dim s As String = folderPath & "\App_pre.txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"             ", " "}, StringSplitOptions.RemoveEmptyEntries)
                result.PYpileRES(display).HReaction_XX = CDbl(parts(0)) / nodes(display).ProjectionLength

                result.PYpileRES(display).HReaction_YY = CDbl(parts(1)) / nodes(display).ProjectionLength


                result.PYpileRES(display).FReaction_XX = CDbl(parts(0))
                result.PYpileRES(display).FReaction_YY = CDbl(parts(1))
                result.PYpileRES(display).HReaction_XX = Math.Round(result.PYpileRES(display).HReaction_XX, 8)
                result.PYpileRES(display).HReaction_YY = Math.Round(result.PYpileRES(display).HReaction_YY, 8)
                result.PYpileRES(display).FReaction_XX = Math.Round(result.PYpileRES(display).FReaction_XX, 8)
                result.PYpileRES(display).FReaction_YY = Math.Round(result.PYpileRES(display).FReaction_YY, 8)
                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives strain and stress of a single pile in 3d dynamic analysis.
    ''' </summary>
    Public Function getPYstress3dsingleDyna(ByVal folderPath As String, ByRef stepIndex As Integer, ByRef result As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of HelixPile.meshNodePY))
        Dim rezullst As Object
        ' The step number is appended to "DyApp_pre". For example step 4 reads DyApp_pre4.txt into
        ' PYpileRESDyn(4).
        Dim s As String = folderPath & "\DyApp_pre" & CStr(stepIndex) & ".txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"       ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' nodes is indexed by line just as in the static readers, so it needs an entry for
                ' every line of the step file.
                result.PYpileRESDyn(stepIndex)(display).HReaction_XX = CDbl(parts(0)) / nodes(display).ProjectionLength

                result.PYpileRESDyn(stepIndex)(display).HReaction_YY = CDbl(parts(1)) / nodes(display).ProjectionLength


                result.PYpileRESDyn(stepIndex)(display).FReaction_XX = CDbl(parts(0))
                result.PYpileRESDyn(stepIndex)(display).FReaction_YY = CDbl(parts(1))
                result.PYpileRESDyn(stepIndex)(display).HReaction_XX = Math.Round(result.PYpileRESDyn(stepIndex)(display).HReaction_XX, 8)
                result.PYpileRESDyn(stepIndex)(display).HReaction_YY = Math.Round(result.PYpileRESDyn(stepIndex)(display).HReaction_YY, 8)
                result.PYpileRESDyn(stepIndex)(display).FReaction_XX = Math.Round(result.PYpileRESDyn(stepIndex)(display).FReaction_XX, 8)
                result.PYpileRESDyn(stepIndex)(display).FReaction_YY = Math.Round(result.PYpileRESDyn(stepIndex)(display).FReaction_YY, 8)

                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives strain and stress of the pilegroup in the dynamic analysis
    ''' </summary>
    Public Function getPYstressGroupDyna(ByVal folderPath As String, ByRef prefix As String, ByRef stepIndex As Integer, ByRef result As MOD_HelicalPileResults.StressPoint, ByRef nodes As List(Of HelixPile.meshNodePY))
        Dim rezullst As Object
        ' For example prefix "G1" and step 2 read folderPath\G1AppPressDyna2.txt, and the values
        ' are written to PYpileRESDyn(2).
        Dim s As String = folderPath & "\" & prefix & "AppPressDyna" & CStr(stepIndex) & ".txt"
        Dim parts() As String

        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"      ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Same division by ProjectionLength and rounding to 8 decimals as the static group
                ' reader.
                result.PYpileRESDyn(stepIndex)(display).HReaction_XX = CDbl(parts(0)) / nodes(display).ProjectionLength

                result.PYpileRESDyn(stepIndex)(display).HReaction_YY = CDbl(parts(1)) / nodes(display).ProjectionLength

                result.PYpileRESDyn(stepIndex)(display).FReaction_XX = CDbl(parts(0))
                result.PYpileRESDyn(stepIndex)(display).FReaction_YY = CDbl(parts(1))
                result.PYpileRESDyn(stepIndex)(display).HReaction_XX = Math.Round(result.PYpileRESDyn(stepIndex)(display).HReaction_XX, 8)
                result.PYpileRESDyn(stepIndex)(display).HReaction_YY = Math.Round(result.PYpileRESDyn(stepIndex)(display).HReaction_YY, 8)
                result.PYpileRESDyn(stepIndex)(display).FReaction_XX = Math.Round(result.PYpileRESDyn(stepIndex)(display).FReaction_XX, 8)
                result.PYpileRESDyn(stepIndex)(display).FReaction_YY = Math.Round(result.PYpileRESDyn(stepIndex)(display).FReaction_YY, 8)


                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives the stress of a pilegroup.
    ''' </summary>
    Public Function getPileStressPilegroup(ByVal prefix As String, ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint)
        Dim rezullst As Object
        ' For example prefix "G1" reads folderPath\G1Mass.txt. The return value is Nothing whether
        ' or not the file exists.
        Dim s As String = folderPath & "\" & prefix & "Mass.txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"       ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Each line has twelve values: columns 0 to 5 belong to element k and columns 6 to
                ' 11 are negated into the top of element k+1. Columns 3 and 9 are not read.
                ' PYpileRES needs one more element than the file has lines.
                result.PYpileRES(display).Paxial = CDbl(parts(0))
                ' PaxialBot is the negated column 6. For example a value of -10 there stores 10.
                result.PYpileRES(display).PaxialBot = -CDbl(parts(6))
                result.PYpileRES(display).MBOT_XX = CDbl(parts(5))
                ' Moments are cross-mapped: MBOT_XX comes from column 5 and MBOT_YY from column 4,
                ' with the matching top moments from columns 11 and 10.
                result.PYpileRES(display + 1).MTOP_XX = -CDbl(parts(11))
                result.PYpileRES(display).MBOT_YY = CDbl(parts(4))
                result.PYpileRES(display + 1).MTOP_YY = -CDbl(parts(10))
                result.PYpileRES(display).VBOT_XX = CDbl(parts(1))
                result.PYpileRES(display + 1).VTOP_XX = -CDbl(parts(7))
                result.PYpileRES(display).VBOT_YY = CDbl(parts(2))
                result.PYpileRES(display + 1).VTOP_YY = -CDbl(parts(8))
                ' Moments and shears are rounded to 8 decimals after assignment. Paxial and
                ' PaxialBot keep full precision.
                result.PYpileRES(display).MBOT_XX = Math.Round(result.PYpileRES(display).MBOT_XX, 8)
                result.PYpileRES(display + 1).MTOP_XX = Math.Round(result.PYpileRES(display + 1).MTOP_XX, 8)
                result.PYpileRES(display).MBOT_YY = Math.Round(result.PYpileRES(display).MBOT_YY, 8)
                result.PYpileRES(display + 1).MTOP_YY = Math.Round(result.PYpileRES(display + 1).MTOP_YY, 8)
                result.PYpileRES(display).VBOT_XX = Math.Round(result.PYpileRES(display).VBOT_XX, 8)
                result.PYpileRES(display + 1).VTOP_XX = Math.Round(result.PYpileRES(display + 1).VTOP_XX, 8)
                result.PYpileRES(display).VBOT_YY = Math.Round(result.PYpileRES(display).VBOT_YY, 8)
                result.PYpileRES(display + 1).VTOP_YY = Math.Round(result.PYpileRES(display + 1).VTOP_YY, 8)
                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives the stress of a single pile in 3d.
    ''' </summary>
    Public Function getPileStress3dsingle(ByVal folderPath As String, ByRef result As MOD_HelicalPileResults.StressPoint)
        Dim rezullst As Object
        ' Same twelve-column layout and rounding as getPileStressPilegroup, read from Mass.txt
        ' with no prefix.
        Dim s As String = folderPath & "\Mass.txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"              ", " "}, StringSplitOptions.RemoveEmptyEntries)
                result.PYpileRES(display).Paxial = CDbl(parts(0))
                result.PYpileRES(display).PaxialBot = -CDbl(parts(6))
                result.PYpileRES(display).MBOT_XX = CDbl(parts(5))
                result.PYpileRES(display + 1).MTOP_XX = -CDbl(parts(11))
                result.PYpileRES(display).MBOT_YY = CDbl(parts(4))
                result.PYpileRES(display + 1).MTOP_YY = -CDbl(parts(10))
                result.PYpileRES(display).VBOT_XX = CDbl(parts(1))
                result.PYpileRES(display + 1).VTOP_XX = -CDbl(parts(7))
                result.PYpileRES(display).VBOT_YY = CDbl(parts(2))
                result.PYpileRES(display + 1).VTOP_YY = -CDbl(parts(8))
                result.PYpileRES(display).MBOT_XX = Math.Round(result.PYpileRES(display).MBOT_XX, 8)
                result.PYpileRES(display + 1).MTOP_XX = Math.Round(result.PYpileRES(display + 1).MTOP_XX, 8)
                result.PYpileRES(display).MBOT_YY = Math.Round(result.PYpileRES(display).MBOT_YY, 8)
                result.PYpileRES(display + 1).MTOP_YY = Math.Round(result.PYpileRES(display + 1).MTOP_YY, 8)
                result.PYpileRES(display).VBOT_XX = Math.Round(result.PYpileRES(display).VBOT_XX, 8)
                result.PYpileRES(display + 1).VTOP_XX = Math.Round(result.PYpileRES(display + 1).VTOP_XX, 8)
                result.PYpileRES(display).VBOT_YY = Math.Round(result.PYpileRES(display).VBOT_YY, 8)
                result.PYpileRES(display + 1).VTOP_YY = Math.Round(result.PYpileRES(display + 1).VTOP_YY, 8)

                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives the stress of a single pile in 3d at a step of the dynamic analysis (the Mass file of the step, as getPYstress3dsingleDyna reads DyApp_pre).
    ''' </summary>
    Public Function getPileStress3dsingledyna(ByVal folderPath As String, ByRef stepIndex As Integer, ByRef result As MOD_HelicalPileResults.StressPoint)
        Dim rezullst As Object
        ' For example step 3 reads DyMass3.txt. Rows k and k+1 of PYpileRESDyn(3) are filled, so
        ' that row needs one more element than the file has lines.
        Dim s As String = folderPath & "\DyMass" & CStr(stepIndex) & ".txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"              ", " "}, StringSplitOptions.RemoveEmptyEntries)
                result.PYpileRESDyn(stepIndex)(display).Paxial = CDbl(parts(0))
                result.PYpileRESDyn(stepIndex)(display).PaxialBot = -CDbl(parts(6))
                ' Here the rounding is applied while assigning rather than afterwards, with the
                ' same columns and signs as the static twelve-column readers.
                result.PYpileRESDyn(stepIndex)(display).MBOT_XX = Math.Round(CDbl(parts(5)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).MTOP_XX = Math.Round(-CDbl(parts(11)), 8)
                result.PYpileRESDyn(stepIndex)(display).MBOT_YY = Math.Round(CDbl(parts(4)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).MTOP_YY = Math.Round(-CDbl(parts(10)), 8)
                result.PYpileRESDyn(stepIndex)(display).VBOT_XX = Math.Round(CDbl(parts(1)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).VTOP_XX = Math.Round(-CDbl(parts(7)), 8)
                result.PYpileRESDyn(stepIndex)(display).VBOT_YY = Math.Round(CDbl(parts(2)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).VTOP_YY = Math.Round(-CDbl(parts(8)), 8)

                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub retreives the stress of a pilegroup at a step of the dynamic analysis (the Mass file of the step, as getPYstressGroupDyna reads AppPressDyna).
    ''' </summary>
    Public Function getPileStressGroupdyna(ByVal folderPath As String, ByRef prefix As String, ByRef stepIndex As Integer, ByRef result As MOD_HelicalPileResults.StressPoint)
        Dim rezullst As Object
        ' For example prefix "G1" and step 2 read folderPath\G1MassDyna2.txt into PYpileRESDyn(2).
        Dim s As String = folderPath & "\" & prefix & "MassDyna" & CStr(stepIndex) & ".txt"
        Dim parts() As String
        If Not My.Computer.FileSystem.FileExists(s) Then
            rezullst = Nothing
        Else
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            While Not reader.EndOfStream
                Dim line As String = reader.ReadLine()
                parts = line.Split(New String() {"       ", " "}, StringSplitOptions.RemoveEmptyEntries)
                ' Same column mapping, negation and 8-decimal rounding as
                ' getPileStress3dsingledyna.
                result.PYpileRESDyn(stepIndex)(display).Paxial = CDbl(parts(0))
                result.PYpileRESDyn(stepIndex)(display).PaxialBot = -CDbl(parts(6))
                result.PYpileRESDyn(stepIndex)(display).MBOT_XX = Math.Round(CDbl(parts(5)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).MTOP_XX = Math.Round(-CDbl(parts(11)), 8)
                result.PYpileRESDyn(stepIndex)(display).MBOT_YY = Math.Round(CDbl(parts(4)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).MTOP_YY = Math.Round(-CDbl(parts(10)), 8)
                result.PYpileRESDyn(stepIndex)(display).VBOT_XX = Math.Round(CDbl(parts(1)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).VTOP_XX = Math.Round(-CDbl(parts(7)), 8)
                result.PYpileRESDyn(stepIndex)(display).VBOT_YY = Math.Round(CDbl(parts(2)), 8)
                result.PYpileRESDyn(stepIndex)(display + 1).VTOP_YY = Math.Round(-CDbl(parts(8)), 8)

                display += 1
            End While
            reader.Dispose()
        End If
        Return rezullst
    End Function
    ''' <summary>
    ''' This sub read exitcode returned by TCL after completion of analysis
    ''' </summary>
    ''' <param name="path"> Path of working directory</param>
    ''' <param name="code"> return value of exitcode</param>
    Sub getExitCode(ByVal path As String, Optional ByRef code As Integer = 0)
        ' Starts at 0, so an existing but empty EXITCODE.txt reports code 0.
        Dim exitcode As Integer
        Dim s As String = path & "\EXITCODE.txt"
        If My.Computer.FileSystem.FileExists(s) Then
            Dim reader As StreamReader = New StreamReader(s)
            Dim display As Integer = 0
            ' Every line is read and each one overwrites the previous value, so the last line of
            ' the file decides the code.
            While Not reader.EndOfStream
                ' The line text is converted to Integer implicitly. A non-numeric line raises an
                ' InvalidCastException.
                exitcode = reader.ReadLine()
                display += 1
            End While
            reader.Dispose()
            ' code is set only when the file exists; otherwise the caller's value, 0 by default,
            ' stays as it was.
            code = exitcode
            ' The box is shown only for a nonzero code and only when SuppressMessages is False.
            ' The sub returns normally afterwards, leaving any further action to the caller.
            If exitcode <> 0 AndAlso AnalysisFileIO.SuppressMessages = False Then
                MsgBox("ExitCode = " & exitcode & " DeepExGui will be closed!", MsgBoxStyle.Critical)
            End If
        End If
    End Sub
End Module
