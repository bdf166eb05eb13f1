' For index K, sets each spring's R to its q divided by E, over either the active or the passive
' spring pairs as N selects, then overwrites the last node's B spring R with a stored value.
Partial Module SoilSpringSetup
    Public Sub Resist_KpDIV(ByVal K As Int32, ByRef Z As WallAnalysis.WallSolver, ByVal N As Int32, ByVal E As Double)
        Dim SP As Int32
        ' N of -1 picks the active arrays. Springs not flagged for K keep their old R.
        If N = -1 Then
            For SP = BinaryResources.GetInt(1) To Z.NodeCount Step BinaryResources.GetInt(0)
                If Z.ActiveSpringsA(SP).IsActive(K) Then Z.ActiveSpringsA(SP).R(K) = Z.ActiveSpringsA(SP).q(K) / E
                If Z.ActiveSpringsB(SP).IsActive(K) Then Z.ActiveSpringsB(SP).R(K) = Z.ActiveSpringsB(SP).q(K) / E
            Next
            ' Runs after the loop, so this stored value replaces whatever the loop wrote at the
            ' last node.
            Z.ActiveSpringsB(Z.NodeCount).R(K) = BinaryResources.GetDouble(8)
        End If
        ' Division by an E of zero yields infinity or NaN in Double arithmetic rather than an
        ' exception.
        If N = BinaryResources.GetInt(0) Then
            For SP = BinaryResources.GetInt(1) To Z.NodeCount Step BinaryResources.GetInt(0)
                If Z.PassiveSpringsA(SP).IsActive(K) Then Z.PassiveSpringsA(SP).R(K) = Z.PassiveSpringsA(SP).q(K) / E
                If Z.PassiveSpringsB(SP).IsActive(K) Then Z.PassiveSpringsB(SP).R(K) = Z.PassiveSpringsB(SP).q(K) / E
            Next
            Z.PassiveSpringsB(Z.NodeCount).R(K) = BinaryResources.GetDouble(8)
        End If
    End Sub

End Module
