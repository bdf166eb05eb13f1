' Writes Tcl recorder commands for a pile's nodes and beam elements into the text file opened as
' file number 1, so that file must be open before any of these methods is called. Each method
' writes one recorder per group of items, ranging from the ID of item 1 to the ID of item Count -
' 1 plus 100000. The variants differ in output folder, file names, whether a time column is
' requested, and what is recorded.
Imports DeepEx2
Imports CBIOS4NET
Imports System.IO

Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        Public Sub RecordersTclPileroup(ByRef pileName As String)
            'NEW BEAM NODAL FORCES
            PrintLine(1, "recorder Node -file Fem/PileForce_up_" & pileName & ".txt \")
            ' The upper bound adds 100000 to the last listed node ID, so IDs 1 and 20 give "1 to
            ' 100020".
            PrintLine(1, "    " & Nodes(1).id & " to " & (Nodes(Nodes.Count - 1).id + 100000) & " \")
            PrintLine(1, "    -dof 1 2 3 reaction")
            PrintLine(1, "")
            ' The line starting with # is a Tcl comment and does not affect the recorder above it.
            PrintLine(1, "# up nodal forces")

            'SECTION FORCES
            PrintLine(1, "recorder Element -file Fem/PileForceSection_up_" & pileName & ".txt \")
            PrintLine(1, "    " & Elements(1).id & " to " & (Elements(Elements.Count - 1).id + 100000) & " \")
            PrintLine(1, "    section 1 force")
            PrintLine(1, "")
            PrintLine(1, "# up section forces")

            'NEW BEAM NODAL FORCES
            PrintLine(1, "recorder Node -file Fem/PileForce_do_" & pileName & ".txt \")
            ' This recorder uses the SecondaryItems IDs and records displacements, not reactions.
            PrintLine(1, "    " & SecondaryItems(1).id & " to " & (SecondaryItems(SecondaryItems.Count - 1).id + 100000) & " \")
            PrintLine(1, "    -dof 1 2 3 disp")
            PrintLine(1, "")
            PrintLine(1, "# down nodal forces")
        End Sub

        ''' <summary>
        ''' Writes the same three recorders as RecordersTclPileroup, but under the Tcl variable
        ''' $output_folder and with -time, which adds the analysis time to each output row.
        ''' </summary>
        Public Sub RecordersTclPileroupdyn(ByRef pileName As String)
            'NEW BEAM NODAL FORCES
            PrintLine(1, "recorder Node -file $output_folder/PileForce_up_" & pileName & ".txt -time \")
            PrintLine(1, "    " & Nodes(1).id & " to " & (Nodes(Nodes.Count - 1).id + 100000) & " \")
            PrintLine(1, "    -dof 1 2 3 reaction")
            PrintLine(1, "")
            PrintLine(1, "# up nodal forces")

            'SECTION FORCES
            PrintLine(1, "recorder Element -file $output_folder/PileForceSection_up_" & pileName & ".txt -time \")
            PrintLine(1, "    " & Elements(1).id & " to " & (Elements(Elements.Count - 1).id + 100000) & " \")
            PrintLine(1, "    section 1 force")
            PrintLine(1, "")
            PrintLine(1, "# up section forces")

            'NEW BEAM NODAL FORCES
            PrintLine(1, "recorder Node -file $output_folder/PileForce_do_" & pileName & ".txt -time \")
            PrintLine(1, "    " & SecondaryItems(1).id & " to " & (SecondaryItems(SecondaryItems.Count - 1).id + 100000) & " \")
            PrintLine(1, "    -dof 1 2 3 disp")
            PrintLine(1, "")
            PrintLine(1, "# down nodal forces")
        End Sub

        ''' <summary>
        ''' Writes only the node reaction and section force recorders, and the pile name follows the
        ''' file prefix with no separator.
        ''' </summary>
        Public Sub RecordersTclPileroupFEM(ByRef pileName As String)
            'NEW BEAM NODAL FORCES
            PrintLine(1, "recorder Node -file $output_folder/PileForce" & pileName & ".txt -time \")
            PrintLine(1, "    " & Nodes(1).id & " to " & (Nodes(Nodes.Count - 1).id + 100000) & " \")
            PrintLine(1, "    -dof 1 2 3 reaction")
            PrintLine(1, "")
            PrintLine(1, "# pile with free field")

            'SECTION FORCES
            PrintLine(1, "recorder Element -file $output_folder/PileForceSectionNoFf" & pileName & ".txt -time \")
            PrintLine(1, "    " & Elements(1).id & " to " & (Elements(Elements.Count - 1).id + 100000) & " \")
            PrintLine(1, "    section 1 force")
            PrintLine(1, "")
            PrintLine(1, "# pile without free field")
        End Sub

        Public Sub RecordersTclPileroupEigen(ByRef modeIndex As Integer, ByRef label As String)
            'NEW BEAM NODAL FORCES
            PrintLine(1, "recorder Node -file $output_folder/" & modeIndex & "_" & label & ".txt \")
            ' The node range is given after -node and fits on one line, so no continuation
            ' backslash is printed.
            PrintLine(1, "    -node " & Nodes(1).id & " to " & (Nodes(Nodes.Count - 1).id + 100000) & " -dof 1 2 3 reaction")

            'SECTION FORCES
            PrintLine(1, "recorder Element -file Fem/PileForceSection" & modeIndex & "_do.txt -time \")
            PrintLine(1, "    section 1 deformation")
            PrintLine(1, "")
        End Sub

    End Class

End Module
