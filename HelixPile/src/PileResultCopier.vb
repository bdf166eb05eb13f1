''' <summary>
''' Copies pile analysis results field by field from a source StressPoint into a target, and
''' declares small result structures used alongside them. CopyStressPoint drives the process.
''' Per-depth arrays go through GeometryHelpers.Array_Copy. PYpileResult collections are rebuilt by
''' the CopyPYpileResult overloads, which step down from list to array to single result. Spring
''' curves go through the CopyPYresponse overloads. A Nothing input mostly gives a Nothing output,
''' but empty input differs: an empty PYpileResult list or array yields an empty copy, while an
''' empty PYresponse list yields Nothing.
''' </summary>
Module PileResultCopier

    ''' <summary>
    ''' Targets are passed ByRef so Array_Copy and the overloads below can replace the target's
    ''' arrays and lists outright. Scalar maxima are assigned directly, and soil layers are cloned
    ''' one by one at the end.
    ''' </summary>
    Public Sub CopyStressPoint(ByRef source As StressPoint, ByRef target As StressPoint)
        GeometryHelpers.Array_Copy(source.Z, target.Z)
        GeometryHelpers.Array_Copy(source.X, target.X)
        GeometryHelpers.Array_Copy(source.Y, target.Y)
        GeometryHelpers.Array_Copy(source.SVeff, target.SVeff)
        GeometryHelpers.Array_Copy(source.SHeff, target.SHeff)
        GeometryHelpers.Array_Copy(source.KhLat, target.KhLat)
        GeometryHelpers.Array_Copy(source.SVtot, target.SVtot)
        GeometryHelpers.Array_Copy(source.U, target.U)
        GeometryHelpers.Array_Copy(source.fr, target.fr)
        GeometryHelpers.Array_Copy(source.q, target.q)
        GeometryHelpers.Array_Copy(source.c, target.c)
        GeometryHelpers.Array_Copy(source.tf_shaft, target.tf_shaft)
        GeometryHelpers.Array_Copy(source.tf_down, target.tf_down)
        GeometryHelpers.Array_Copy(source.PdownDrag, target.PdownDrag)
        GeometryHelpers.Array_Copy(source.dyGlobal, target.dyGlobal)
        GeometryHelpers.Array_Copy(source.tf_shaftForTorque, target.tf_shaftForTorque)
        GeometryHelpers.Array_Copy(source.D_Shaft, target.D_Shaft)
        GeometryHelpers.Array_Copy(source.D_FINS, target.D_FINS)
        GeometryHelpers.Array_Copy(source.tf_cylinder, target.tf_cylinder)
        GeometryHelpers.Array_Copy(source.D_Cylinder, target.D_Cylinder)
        GeometryHelpers.Array_Copy(source.xWidth, target.xWidth)
        GeometryHelpers.Array_Copy(source.yWidth, target.yWidth)
        GeometryHelpers.Array_Copy(source.OCR, target.OCR)
        GeometryHelpers.Array_Copy(source.MySurfaceAng, target.MySurfaceAng)
        GeometryHelpers.Array_Copy(source.KaLat, target.KaLat)
        GeometryHelpers.Array_Copy(source.KpLat, target.KpLat)
        GeometryHelpers.Array_Copy(source.N60, target.N60)
        GeometryHelpers.Array_Copy(source.N60_NotDepthCorrected, target.N60_NotDepthCorrected)
        GeometryHelpers.Array_Copy(source.Nspt, target.Nspt)
        GeometryHelpers.Array_Copy(source.N10, target.N10)
        GeometryHelpers.Array_Copy(source.z, target.z)
        GeometryHelpers.Array_Copy(source.Omega, target.Omega)
        GeometryHelpers.Array_Copy(source.NHsectionID, target.NHsectionID)
        GeometryHelpers.Array_Copy(source.percentageL, target.percentageL)
        GeometryHelpers.Array_Copy(source.Lid, target.Lid)
        GeometryHelpers.Array_Copy(source.PER, target.PER)
        GeometryHelpers.Array_Copy(source.X3D, target.X3D)
        GeometryHelpers.Array_Copy(source.Y3D, target.Y3D)
        GeometryHelpers.Array_Copy(source.Z3D, target.Z3D)
        GeometryHelpers.Array_Copy(source.dz_soil, target.dz_soil)
        GeometryHelpers.Array_Copy(source.uWaveX, target.uWaveX)
        GeometryHelpers.Array_Copy(source.uWaveY, target.uWaveY)
        GeometryHelpers.Array_Copy(source.uFlowX, target.uFlowX)
        GeometryHelpers.Array_Copy(source.uFlowY, target.uFlowY)
        ' PYpileRES, PYpileRESDyn and PYpileRES3D are replaced with collections newly built by
        ' CopyPYpileResult, so a Nothing source leaves the target Nothing as well.
        target.PYpileRES = CopyPYpileResult(source.PYpileRES)
        target.PYpileRESDyn = CopyPYpileResult(source.PYpileRESDyn)
        ' Axial springs, the structural curve and FRADIAL each go through whichever CopyPYresponse
        ' overload matches their declared type.
        CopyPYresponse(source.AxialSpring, target.AxialSpring)
        CopyPYresponse(source.AxialSpringTension, target.AxialSpringTension)
        CopyPYresponse(source.PYpileSTR, target.PYpileSTR)
        target.PYpileRES3D = CopyPYpileResult(source.PYpileRES3D)
        CopyPYresponse(source.FRADIAL, target.FRADIAL)
        target.Vxmax = source.Vxmax
        target.Vymax = source.Vymax
        target.Mxmax = source.Mxmax
        target.Mymax = source.Mymax
        target.Dxmax = source.Dxmax
        target.Dymax = source.Dymax
        target.DzMax = source.DzMax
        target.DzMin = source.DzMin
        target.HasExternalCasing = source.HasExternalCasing
        ' When source.SL is Nothing or empty, target.SL is left as it was rather than cleared, so
        ' a reused target can keep its earlier layers.
        If source.SL IsNot Nothing Then
            Dim lastLayer As Integer = source.SL.GetUpperBound(0)
            If lastLayer >= 0 Then
                ' ReDim without Preserve drops the target's old layer array before each slot is
                ' filled with a clone of the matching source layer.
                ReDim target.SL(lastLayer)
                For i As Integer = 0 To lastLayer
                    target.SL(i) = source.SL(i).Clone(False, False)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new array with the source's upper bound and copies each element through the
    ''' single-result overload. An empty source (upper bound -1) yields an empty array, and Nothing
    ''' yields Nothing.
    ''' </summary>
    Public Function CopyPYpileResult(ByRef source() As MOD_HelicalPileResults.PYpileResult) As MOD_HelicalPileResults.PYpileResult()
        Dim result() As MOD_HelicalPileResults.PYpileResult
        If source Is Nothing Then
            result = Nothing
        Else
            Dim lastIndex As Integer = source.GetUpperBound(0)
            Dim copies(lastIndex) As MOD_HelicalPileResults.PYpileResult
            For i As Integer = 0 To lastIndex
                ' source(i) is a single PYpileResult, so overload resolution picks the element
                ' copier, not this array overload.
                copies(i) = CopyPYpileResult(source(i))
            Next
            result = copies
        End If
        Return result
    End Function

    ''' <summary>
    ''' Rebuilds the list in the same order, copying each inner array through the array overload. An
    ''' empty list gives a new empty list, and a Nothing entry stays Nothing.
    ''' </summary>
    Public Function CopyPYpileResult(ByRef source As List(Of MOD_HelicalPileResults.PYpileResult())) As List(Of MOD_HelicalPileResults.PYpileResult())
        Dim result As List(Of MOD_HelicalPileResults.PYpileResult())
        If source Is Nothing Then
            result = Nothing
        Else
            Dim copies As New List(Of MOD_HelicalPileResults.PYpileResult())
            For Each item As MOD_HelicalPileResults.PYpileResult() In source
                Dim copy() As MOD_HelicalPileResults.PYpileResult = CopyPYpileResult(item)
                copies.Add(copy)
            Next
            result = copies
        End If
        Return result
    End Function

    ''' <summary>
    ''' Creates a fresh PYpileResult and assigns each field from the source. Only the three eigen
    ''' arrays are duplicated explicitly.
    ''' </summary>
    Public Function CopyPYpileResult(ByRef source As MOD_HelicalPileResults.PYpileResult) As MOD_HelicalPileResults.PYpileResult
        Dim result As MOD_HelicalPileResults.PYpileResult
        result = New MOD_HelicalPileResults.PYpileResult
        result.MTOP_XX = source.MTOP_XX
        result.MBOT_XX = source.MBOT_XX
        result.VTOP_XX = source.VTOP_XX
        result.VBOT_XX = source.VBOT_XX
        result.MTOP_YY = source.MTOP_YY
        result.MBOT_YY = source.MBOT_YY
        result.VTOP_YY = source.VTOP_YY
        result.VBOT_YY = source.VBOT_YY
        result.MTOP_XX_global = source.MTOP_XX_global
        result.MBOT_XX_global = source.MBOT_XX_global
        result.VTOP_XX_global = source.VTOP_XX_global
        result.VBOT_XX_global = source.VBOT_XX_global
        result.MTOP_YY_global = source.MTOP_YY_global
        result.MBOT_YY_global = source.MBOT_YY_global
        result.VTOP_YY_global = source.VTOP_YY_global
        result.VBOT_YY_global = source.VBOT_YY_global
        result.MTOP_COMB = source.MTOP_COMB
        result.MBOT_COMB = source.MBOT_COMB
        result.VTOP_COMB = source.VTOP_COMB
        result.VBOT_COMB = source.VBOT_COMB
        result.DX = source.DX
        result.DY = source.DY
        result.DZ = source.DZ
        result.DxMax = source.DxMax
        ' Array.Clone makes a new array holding the same doubles, so later edits to result.DxEigen
        ' do not reach the source. A Nothing eigen array leaves the new result's default in place.
        If source.DxEigen IsNot Nothing Then
            result.DxEigen = CType(source.DxEigen.Clone(), Double())
        End If
        If source.DyEigen IsNot Nothing Then
            result.DyEigen = CType(source.DyEigen.Clone(), Double())
        End If
        If source.DzEigen IsNot Nothing Then
            result.DzEigen = CType(source.DzEigen.Clone(), Double())
        End If
        result.RX = source.RX
        result.RY = source.RY
        result.RZ = source.RZ
        result.HReaction_XX = source.HReaction_XX
        result.HReaction_YY = source.HReaction_YY
        result.HReaction_XX_global = source.HReaction_XX_global
        result.HReaction_YY_global = source.HReaction_YY_global
        result.HReaction_COMB = source.HReaction_COMB
        result.FReaction_XX = source.FReaction_XX
        result.FReaction_YY = source.FReaction_YY
        result.SECTION_TYPE = source.SECTION_TYPE
        result.Paxial = source.Paxial
        result.PaxialBot = source.PaxialBot
        result.McapXX = source.McapXX
        result.McapYY = source.McapYY
        result.VcapTOP = source.VcapTOP
        result.VcapBOT = source.VcapBOT
        result.VcapTOPYY = source.VcapTOPYY
        result.VcapBOTYY = source.VcapBOTYY
        result.VcapXX = source.VcapXX
        result.VcapYY = source.VcapYY
        result.Pcap = source.Pcap
        result.StressCheck = source.StressCheck
        result.StressCheckP = source.StressCheckP
        result.StressCheckM = source.StressCheckM
        result.StressCheckV = source.StressCheckV
        result.EI = source.EI
        result.THETA = source.THETA
        result.Fradial = source.Fradial
        result.FradialCAP = source.FradialCAP
        Return result
    End Function

    ''' <summary>
    ''' Copies the P and y arrays through Array_Copy, then the name.
    ''' </summary>
    Public Sub CopyPYresponse(ByRef source As MOD_HelicalPileResults.PYresponse, ByRef target As MOD_HelicalPileResults.PYresponse)
        GeometryHelpers.Array_Copy(source.P, target.P)
        GeometryHelpers.Array_Copy(source.y, target.y)
        ' VB string comparison treats Nothing like an empty string. A source without a name
        ' therefore keeps the target's existing name instead of blanking it.
        If source.Name <> "" Then
            target.Name = source.Name
        End If
    End Sub

    ''' <summary>
    ''' Sizes target to the source's upper bound and puts a new PYresponse in every slot before
    ''' copying, so the element overload never gets an unset entry.
    ''' </summary>
    Public Sub CopyPYresponse(ByRef source() As MOD_HelicalPileResults.PYresponse, ByRef target() As MOD_HelicalPileResults.PYresponse)
        If source Is Nothing Then
            target = Nothing
            Return
        End If
        Dim lastIndex As Integer = source.GetUpperBound(0)
        If lastIndex < 0 Then
            target = Nothing
        End If
        ReDim target(lastIndex)
        For i As Integer = 0 To lastIndex
            target(i) = New MOD_HelicalPileResults.PYresponse
            CopyPYresponse(source(i), target(i))
        Next
    End Sub

    ''' <summary>
    ''' Unlike the PYpileResult list copy, an empty source list yields Nothing here rather than an
    ''' empty list.
    ''' </summary>
    Public Sub CopyPYresponse(ByRef source As List(Of MOD_HelicalPileResults.PYresponse), ByRef target As List(Of MOD_HelicalPileResults.PYresponse))
        If source Is Nothing Then
            target = Nothing
            Return
        End If
        Dim lastIndex As Integer = source.Count - 1
        If lastIndex < 0 Then
            target = Nothing
            Return
        End If
        target = New List(Of MOD_HelicalPileResults.PYresponse)
        For i As Integer = 0 To lastIndex
            ' Adding a blank PYresponse first creates index i, so the element overload has a
            ' target to fill.
            target.Add(New MOD_HelicalPileResults.PYresponse)
            CopyPYresponse(source(i), target(i))
        Next
    End Sub

    ''' <summary>
    ''' Copies the curve, multiplies every displacement by factor, then falls back to a fixed
    ''' two-point curve when all loads are zero. Example: y = {0, 0.01, 0.02} with factor 2 becomes
    ''' {0, 0.02, 0.04}.
    ''' </summary>
    Public Sub CopyPYresponseAndMultY(ByRef source As MOD_HelicalPileResults.PYresponse, ByRef target As MOD_HelicalPileResults.PYresponse, ByRef factor As Double)
        CopyPYresponse(source, target)
        If target.y IsNot Nothing Then
            For i As Integer = 0 To target.y.GetUpperBound(0)
                target.y(i) *= factor
            Next
        End If
        If target.y IsNot Nothing Then
            Dim allZero As Boolean = True
            ' Stops at the first nonzero P. For P = {0, 0, 0}, allZero stays True and the curve is
            ' replaced.
            For i As Integer = 0 To target.P.GetUpperBound(0)
                If target.P(i) <> 0 Then
                    allZero = False
                    Exit For
                End If
            Next
            If allZero Then
                ' ReDim without Preserve throws away the scaled y values. The replacement curve is
                ' exactly two points: (0, 0) and (the resource value, 1).
                ReDim target.P(1)
                ReDim target.y(1)
                target.P(0) = 0
                target.y(0) = 0
                target.P(1) = BinaryResources.GetDouble(240)
                target.y(1) = 1
            End If
        End If
    End Sub



    ''' <summary>
    ''' Value type holding only Double fields. Assigning one instance to another copies every field,
    ''' so it needs no copy helper.
    ''' </summary>
    Public Structure PileMaxValues
        Public MaxValue1 As Double
        Public MaxValue2 As Double
        Public MaxValue3 As Double
        Public MaxValue4 As Double
        Public MaxValue5 As Double
        Public MaxValue6 As Double
        Public Dxmax As Double
        Public Dymax As Double
        Public g As Double
        Public h As Double
        Public i As Double
        Public Pmax As Double
        Public Mmax As Double
        Public Vmax As Double
        Public Dmax As Double
        Public MmaxCAP As Double
        Public j As Double
        Public k As Double
        Public l As Double
        Public m As Double
        Public MaxValue14 As Double
        Public MaxValue15 As Double
        Public p As Double
        Public q As Double
        Public MaxValue18 As Double
        Public MaxValue19 As Double
        Public MaxValue20 As Double
        Public MaxValue21 As Double
        Public MaxValue22 As Double
        Public MaxValue23 As Double
        Public MaxValue24 As Double
        Public y As Double
        Public z As Double
        Public aa As Double
        Public ab As Double
        Public ac As Double
        Public ad As Double
        Public ae As Double
        Public af As Double
        Public ag As Double
        Public Hu As Double
        Public Hd As Double
        Public Md As Double
        Public uG As Double
    End Structure







    Public Structure PermanentGeoCheck
        Dim PallGEO As Double
        Dim PultGEO As Double
        Dim PermanentAngle As Double
        Dim EfficiencyFactor As Double
    End Structure

    Public Structure DesignDisplacement
        Dim DXreport As Double
        Dim Displacement As Double
        Dim Deformation As Double
    End Structure

    Public Structure PileEndResponse
        Dim DXreport As Double
        Dim Shear As Double
        Dim Rotation As Double
    End Structure

    Public Structure LoadSolutionSummary
        Dim DX As Double
        Dim Fx As Double
        Dim M As Double
    End Structure

    ''' <summary>
    ''' Both members are arrays, so copying this structure leaves the two copies sharing the same
    ''' arrays rather than duplicating their values.
    ''' </summary>
    Public Structure LateralStiffnessResult
        Dim LateralDisp() As Double
        Dim PrvdStiffness() As Double
    End Structure

End Module
