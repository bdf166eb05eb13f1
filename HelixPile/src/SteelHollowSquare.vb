''' <summary>
''' Builds a fiber section for a square steel tube, optionally filled with grout and wrapped in an
''' outer circular steel tube, and tracks torsional and flexural rigidity alongside the fibers.
''' inputSteelHollowSquare must run before SectionRecorder, which prints the stored torsional
''' rigidity; the element recorders write elasticBeamColumn lines that use the inherited sectionid.
''' </summary>
Public Class SteelHollowSquare
    Inherits InelasticSection 'cell structure
    Dim torsionalRigidity As Single
    Public Overrides Sub inputSteelHollowSquare(steelid, ConfconcId, concId, b, t, Es, Optional Dgrout = 0, Optional Ec = 0, Optional Dexternal = 0, Optional hexternal = 0)
        ' The overall size is the largest of the box width, grout diameter and outer tube
        ' diameter, and width and height both follow it, so the section is treated as square.
        DiameterValue = Math.Max(Math.Max(b, Dgrout), Dexternal)
        Width = Diameter
        Height = Diameter
        ' Top and bottom walls span the full width; the two side walls below run only between
        ' them, so each corner region is counted once.
        InputSqPatch(steelid, 42, 21, -b / 2, b / 2 - t, b / 2, b / 2) 'steel2
        InputSqPatch(steelid, 42, 21, -b / 2, -b / 2, b / 2, -b / 2 + t) 'steel4
        InputSqPatch(steelid, 21, 42, -b / 2, -b / 2 + t, -b / 2 + t, b / 2 - t) 'steel5
        InputSqPatch(steelid, 21, 42, b / 2 - t, -b / 2 + t, b / 2, b / 2 - t) 'steel6
        ' Assigned rather than added, so it restarts on each call, while FlexuralRigidity keeps
        ' adding to its inherited value. Example: b = 200, t = 10 gives 190^2 * 10 = 361000,
        ' scaled by Es/230000.
        torsionalRigidity = (Es / 230000) * ((b - t) ^ 2 * t)
        FlexuralRigidity = FlexuralRigidity + (Es * ((((b) ^ 4) / 6) - (((b - t) ^ 4) / 6)))
        If Dgrout > 0 Then
            ' The two tests are complementary, so exactly one grout layout is used: a single
            ' confined square when Dgrout is at most sqrt(2)*b, otherwise a confined core plus a
            ' circular unconfined patch.
            If Dgrout <= Math.Sqrt(2) * b Then
                InputSqPatch(ConfconcId, 42, 21, -Dgrout / 2, -Dgrout / 2, Dgrout / 2, Dgrout / 2) 'conc 4
            End If
            If Dgrout > Math.Sqrt(2) * b Then
                InputSqPatch(ConfconcId, 42, 21, -(b - t), -(b - t), (b - t), (b - t))
                InputCirPatch(concId, 42, 21, 0, 0, Math.Sqrt(2) * b, Dgrout)
            End If
            torsionalRigidity = torsionalRigidity + (Ec / 52000000) * ((10 * Dgrout ^ 4) / 291000)
            FlexuralRigidity = FlexuralRigidity + Ec * ((10 * Dgrout ^ 4) / 1407000)
        End If
        If Dexternal > 0 Then
            ' The outer tube ring runs from the inner radius Dexternal/2 - hexternal to the outer
            ' radius Dexternal/2.
            InputCirPatch(steelid, 26, 21, 0, 0, ((Dexternal / 2) - hexternal), Dexternal / 2)
            torsionalRigidity = torsionalRigidity + (Es / 230000) * ((10 * Dexternal ^ 4) / 291000 - (10 * (Dexternal - hexternal) ^ 4) / 291000)
            FlexuralRigidity = FlexuralRigidity + Es * ((10 * Dexternal ^ 4) / 1407000 - (10 * (Dexternal - hexternal) ^ 4) / 1407000)
        End If
    End Sub
    ''' <summary>
    ''' torsionalRigidity is 0 until the input routine has run, so calling this first prints zero.
    ''' </summary>
    Public Overrides Sub SectionRecorder(id)
        PrintSection(id, torsionalRigidity)
    End Sub
    ''' <summary>
    ''' Writes the same line as elementRecorder with the geotrid value appended; output goes to file
    ''' number 1, which must already be open.
    ''' </summary>
    Public Overrides Sub elementRecorder3D(id, nodei, nodej, geotrid)
        PrintLine(1, "element elasticBeamColumn " & id & "   " & nodei & "   " & nodej & "   " & 2 & "   " & sectionid & "   " & geotrid)
    End Sub
    Public Overrides Sub elementRecorder(id, nodei, nodej)
        PrintLine(1, "element elasticBeamColumn  " & id & "   " & nodei & "   " & nodej & "   " & 2 & "   " & sectionid & "")
    End Sub
End Class
