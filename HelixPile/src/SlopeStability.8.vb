' Formats strut support row j as an elastic-plastic link element. It returns a one-line element
' record and fills linkName with annotated lines showing how the area, strength and prestress
' values were derived. The record's fields depend on the single or double member flag, the tension
' and elastic flags, and the 2D or 3D layout.
Partial Module SlopeStability

    Public Function PAR_GEN_ELPL_FromStrut(ByVal nodeID1 As String, ByVal nodeID2 As String, ByRef rc As SoilReinforcement.Support, ByRef BL As StrutFunctions.StrutSection, ByRef angleName As String, ByVal j As Integer, ByRef L As Double, ByVal jj As Integer, ByRef widthData As ProjectInfoHelper.ProjectInfo2, ByRef linkName As String, ByRef elementLine As String, ByRef IsThreeD As Boolean) As String

        Dim res As String = ""
        'area
        Dim A As Double

        Dim newE As Double = 144 * 1000000 * 0.004788
        ' Compression capacity is stored as a negative value per unit spacing: Pult 100 at spacing
        ' 2 gives -50.
        Dim compression As Double = Math.Round(-rc.Pult(j) / rc.Spacing, 5)
        Dim tension As Double = 0
        Dim prestressRatio As Double = Math.Round(rc.Prestress(j) / rc.Spacing, 4)
        Dim prestress As Double = rc.Prestress(j)
        ' Rows that are not prestressed zero both values, so any stored Prestress is ignored.
        If rc.IsPrestressed(j) = False Then
            prestressRatio = 0
            prestress = 0
        End If
        ' For jj of 2 or more, the default modulus is replaced by 1/Span².
        If jj >= 2 Then
            newE = 1 / widthData.Span ^ 2
        End If
        ' The percentage becomes a fraction, for example 80 becomes 0.8; without adjustment the
        ' factor is 1.
        Dim Stiffness As Double = rc.StiffAdjustPercent / 100
        If rc.AdjustStiffness = False Then
            Stiffness = 1
        End If

        ' Example: factor 1, area 10, modulus 2, spacing 2 and Lfree 5 give 10/2/2/5 = 0.5.
        ' Spacing and Lfree must be nonzero.
        A = Stiffness * BL.BeamData.A / newE
        A = A * 1 / rc.Spacing
        A = A * 1 / rc.Lfree
        A = Math.Round(A, 10)
        linkName = elementLine & "  " & rc.Elevation & " " & nodeID2 & " "
        If BL.IsDoubleMember = False Then
            linkName = linkName & elementLine & " Single" & vbNewLine
            linkName = linkName & elementLine & " " & Stiffness & " " & Math.Round(BL.BeamData.A, 4) & widthData.Hardener & " " & newE & widthData.Hardener & " " & widthData.Panel & " " & rc.Spacing & " " & widthData.Panel & " " & rc.Lfree & " " & widthData.Panel & " " & A & vbNewLine
        Else
            ' Doubling comes after rounding, so the double member's text lines show the doubled
            ' area.
            A = 2 * A
            linkName = linkName & elementLine & " Double" & vbNewLine
            linkName = linkName & elementLine & " " & Stiffness & " " & Math.Round(BL.BeamData.A, 4) & widthData.Hardener & " " & newE & widthData.Hardener & " " & widthData.Panel & " " & rc.Spacing & " " & widthData.Panel & " " & rc.Lfree & " " & widthData.Panel & " " & A & vbNewLine
        End If
        linkName = linkName & elementLine & " " & Math.Round(rc.Pult(j), 3) & " " & rc.Spacing & " " & Math.Round(compression, 3) & " " & widthData.Material & " " & widthData.Panel & vbNewLine


        linkName = linkName & elementLine & " " & Math.Round(prestress, 3) & " " & widthData.Material & " " & Math.Round(rc.Spacing, 3) & " " & widthData.Panel & " " & prestressRatio & " " & widthData.Material & " " & widthData.Panel & vbNewLine
        If rc.AllowTension Then
            linkName = linkName & elementLine & " Allow  Negative" & vbNewLine
            ' Tension mirrors the compression magnitude, for example -50 becomes 50; otherwise it
            ' stays 0.
            tension = -compression
        End If
        ' This runs after the tension step, so elastic members replace both limits with fixed
        ' large values.
        If BL.ModelAsElastic Then
            linkName = linkName & elementLine & " Model" & vbNewLine
            If rc.AllowTension Then
                tension = 10 ^ 6
            End If
            compression = -10000000
        End If
        Dim nd As String = ""
        If rc.IsSlave Then
            nd = " Slave"
        End If

        ' The 3D record places L before the limits, while the 2D record places it after them.
        If IsThreeD Then
            res = elementLine & " -DeepEx- " & nodeID1 & " " & nodeID2 & " " & rc.Elevation & " " & angleName & " " & A & " " & prestressRatio & " " & L & " " & compression & " " & tension & nd & " -DeepEx- "
        Else
            res = elementLine & " -DeepEx- " & nodeID1 & " " & nodeID2 & " " & rc.Elevation & " " & angleName & " " & A & " " & prestressRatio & " " & compression & " " & tension & " " & L & nd & " -DeepEx- "
        End If
        Return res
    End Function
End Module
