Public Class steelIbeam
    Inherits InelasticSection 'cell structure
    Dim torsionalRigidity As Single
    Public Overrides Sub inputSteelIbeam(steelid, ConfconcId, concId, bf, tf, H, tw, Es, J, I, Optional Dgrout = 0, Optional Ec = 0)
        ' Width follows the flange width and height follows the beam depth, each enlarged to the
        ' grout diameter when that is larger.
        DiameterValue = Math.Max(bf, Dgrout)
        Width = Diameter
        Height = Math.Max(H, Dgrout)
        torsionalRigidity = (Es / 230000) * J
        FlexuralRigidity = FlexuralRigidity + (Es * I)
        InputSqPatch(steelid, 21, 42, H / 2 - tf, -bf / 2, H / 2, bf / 2) 'steel1
        InputSqPatch(steelid, 21, 42, -H / 2, -bf / 2, -H / 2 + tf, bf / 2) 'steel3
        ' The web spans only between the inner flange faces, so it does not overlap the flange
        ' patches.
        InputSqPatch(steelid, 42, 21, -H / 2 + tf, -tw / 2, H / 2 - tf, tw / 2) 'steel5
        If Dgrout > 0 Then
            ' A full disc from radius zero, placed at the centre on top of the steel patches.
            InputCirPatch(concId, 26, 21, 0, 0, 0, Dgrout / 2)
            torsionalRigidity = torsionalRigidity + (Ec / 52000000) * ((10 * Dgrout ^ 4) / 291000)
            FlexuralRigidity = FlexuralRigidity + Ec * ((10 * Dgrout ^ 4) / 1407000)
        End If
    End Sub
    Public Overrides Sub SectionRecorder(id)
        PrintSection(id, torsionalRigidity)
    End Sub
    Public Overrides Sub elementRecorder3D(id, nodei, nodej, geotrid)
        PrintLine(1, "element elasticBeamColumn " & id & "   " & nodei & "   " & nodej & "   " & 2 & "   " & sectionid & "   " & geotrid)
    End Sub
    Public Overrides Sub elementRecorder(id, nodei, nodej)
        PrintLine(1, "element elasticBeamColumn  " & id & "   " & nodei & "   " & nodej & "   " & 2 & "   " & sectionid & "")
    End Sub
End Class
