' Writes Tcl lines for an OpenSees modal run into file number 1, which must already be open. The
' lines wipe the previous analysis, request one eigenmode with the full general Lapack solver, and
' then add output settings and a source of the modal driver script.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Module AnalysisReport

    Sub modalAnalysis(dir)

        Dim file = 1
        Dim Row = New Object() {"#Modal"}
        PrintLine(file, Row)
        PrintLine(file, "Modal" & "file " & dir & "/modalperiod.txt;", TAB(0))
        PrintLine(file, "wipeAnalysis;", TAB(0))
        PrintLine(file, "set nEigenModes 1;", TAB(0))
        PrintLine(file, "set nEigen [eigen -fullGenLapack $nEigenModes];", TAB(0))
        PrintLine(file, "puts $nEigen;", TAB(0))
        PrintLine(file, "exit;", TAB(0))
        PrintLine(file, "#analyze the model", TAB(0))
        PrintLine(file, TAB(0))
        PrintLine(file, "set OutDir " & "modalperiod.txt", TAB(0))
        ' Because + binds tighter than &, dir + 1 is computed before it is joined to the text.
        PrintLine(file, "set c " & dir + 1 & "", TAB(0))
        PrintLine(file, "source 'Modal Analysis Driver.tcl'", TAB(0))
        PrintLine(file, "#analyze the model", TAB(0))
        PrintLine(file, "", TAB(0))

    End Sub

    Sub staticAnalysis()

    End Sub
    Sub DynamicAnalysis()

    End Sub
End Module
