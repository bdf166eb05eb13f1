' Resizes the per-item arrays in a Support record so they all share one upper bound and keep their
' existing values. One routine sizes only the result arrays. Another sizes the input flags plus
' those same result arrays, and an overload applies it to each record of a Support array. Callers
' pass the new upper bound, not a count.
Partial Module MOD_DesignSection


    ''' <summary>
    ''' Sets every result array to upper bound N, so N = 3 gives indices 0 to 3. Growing from 2
    ''' keeps entries 0 to 2 and adds a default entry 3, while shrinking drops the tail.
    ''' </summary>
    Public Sub REDIM_Support_Results(N As Integer, ByRef MySP As ModMain.Support)

        'SET CURRENT ARRAY SIZE
        ReDim Preserve MySP.Fx(N)
        ReDim Preserve MySP.FxST(N)
        ReDim Preserve MySP.FxEND(N)
        ReDim Preserve MySP.Pall(N)
        ReDim Preserve MySP.PallGEO(N)
        ReDim Preserve MySP.PallSTR(N)
        ReDim Preserve MySP.Pult(N)
        ReDim Preserve MySP.PultGEO(N)
        ReDim Preserve MySP.PultSTR(N)
        ReDim Preserve MySP.ResultsExist(N)
        ReDim Preserve MySP.StressCheck(N)
        ReDim Preserve MySP.StressCheckGEO(N)
        ReDim Preserve MySP.StressCheckSTR(N)
        ReDim Preserve MySP.M(N)
        ReDim Preserve MySP.Flat(N)
        ReDim Preserve MySP.MxALL(N)
        ReDim Preserve MySP.MxULT(N)
        ReDim Preserve MySP.MyALL(N)
        ReDim Preserve MySP.MyULT(N)
        ReDim Preserve MySP.FS_ULT(N)
        ReDim Preserve MySP.FS_GEO(N)
        ReDim Preserve MySP.ML(N)
        ReDim Preserve MySP.MR(N)
        ReDim Preserve MySP.MCFactored(N)
        ReDim Preserve MySP.MLfactored(N)
        ReDim Preserve MySP.MRfactored(N)
        ReDim Preserve MySP.MxULTtop(N)
        ReDim Preserve MySP.VL(N)
        ReDim Preserve MySP.VR(N)
        ReDim Preserve MySP.VLfactored(N)
        ReDim Preserve MySP.VRfactored(N)
        ReDim Preserve MySP.VultL(N)
        ReDim Preserve MySP.VultR(N)
        ReDim Preserve MySP.uBottom(N)
        ReDim Preserve MySP.CapGEOcalc(N)
        ReDim Preserve MySP.CapSTRcalc(N)

    End Sub
    ''' <summary>
    ''' Runs the single-record overload on each element; an empty array has upper bound -1, so the
    ''' loop body never runs.
    ''' </summary>
    Public Sub REDIM_Support_Parameters(N As Integer, ByRef MySP() As ModMain.Support)

        Dim i As Integer

        For i = 0 To MySP.GetUpperBound(0)
            ' The array element itself is passed by reference, so the resized arrays end up in
            ' MySP(i).
            REDIM_Support_Parameters(N, MySP(i))
        Next

    End Sub
    ''' <summary>
    ''' Sizes the input flags and settings, then the same result arrays that REDIM_Support_Results
    ''' covers, so every array in the record ends with N + 1 entries.
    ''' </summary>
    Public Sub REDIM_Support_Parameters(N As Integer, ByRef MySP As ModMain.Support)

        'SET CURRENT ARRAY SIZE
        ReDim Preserve MySP.IsActive(N)
        ReDim Preserve MySP.IsFixedatEnd(N)
        ReDim Preserve MySP.IsFixedatWall(N)
        ReDim Preserve MySP.IsPrestressed(N)
        ReDim Preserve MySP.wL(N)
        ReDim Preserve MySP.ThermalE(N)
        ReDim Preserve MySP.TreatSlabAsPlug(N)
        ReDim Preserve MySP.AutoLength(N)

        ' This list matches REDIM_Support_Results one for one; a new result array must be added in
        ' both places, or the two routines will size it differently.
        ReDim Preserve MySP.Fx(N)
        ReDim Preserve MySP.FxST(N)
        ReDim Preserve MySP.FxEND(N)
        ReDim Preserve MySP.Pall(N)
        ReDim Preserve MySP.PallGEO(N)
        ReDim Preserve MySP.PallSTR(N)
        ReDim Preserve MySP.Pult(N)
        ReDim Preserve MySP.PultGEO(N)
        ReDim Preserve MySP.PultSTR(N)
        ReDim Preserve MySP.ResultsExist(N)
        ReDim Preserve MySP.StressCheck(N)
        ReDim Preserve MySP.StressCheckGEO(N)
        ReDim Preserve MySP.StressCheckSTR(N)
        ReDim Preserve MySP.M(N)
        ReDim Preserve MySP.Flat(N)

        ReDim Preserve MySP.MxALL(N)
        ReDim Preserve MySP.MxULT(N)
        ReDim Preserve MySP.MyALL(N)
        ReDim Preserve MySP.MyULT(N)
        ReDim Preserve MySP.FS_ULT(N)
        ReDim Preserve MySP.FS_GEO(N)
        ReDim Preserve MySP.ML(N)
        ReDim Preserve MySP.MR(N)
        ReDim Preserve MySP.MCFactored(N)
        ReDim Preserve MySP.MLfactored(N)
        ReDim Preserve MySP.MRfactored(N)
        ReDim Preserve MySP.MxULTtop(N)
        ReDim Preserve MySP.VL(N)
        ReDim Preserve MySP.VR(N)
        ReDim Preserve MySP.VLfactored(N)
        ReDim Preserve MySP.VRfactored(N)
        ReDim Preserve MySP.VultL(N)
        ReDim Preserve MySP.VultR(N)
        ReDim Preserve MySP.uBottom(N)
        ReDim Preserve MySP.CapGEOcalc(N)
        ReDim Preserve MySP.CapSTRcalc(N)

    End Sub


End Module
