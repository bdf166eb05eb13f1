' Holds a table of multiplier points in PYmult, keyed by each row's Diameter field, and reads it
' back at a requested depth. SetPYMult fills the table with two rows that share the same PushForce
' and PushDisplacement values, one at a constant depth and one at Rdepth. ReturnPYmultsAtDepth
' returns fixed defaults when UsePYmultipliers is off or PYmult is Nothing. Otherwise it picks or
' interpolates table values by comparing the depth against the rows.
Partial Module PileAnalysisModule3
    Partial Public Class DepthMultiplierTable
        ''' <summary>
        ''' Values start from the row at index BinaryResources.GetInt(1), are replaced by the last
        ''' row once xcoord reaches its Diameter, and are interpolated by Find_VALinBetweenX when
        ''' two consecutive rows bracket xcoord. xcoord is never written despite ByRef.
        ''' </summary>
        Public Function ReturnPYmultsAtDepth(ByRef xcoord As Double) As PileResultCopier.PushOverPoint
            Dim vec As PileResultCopier.PushOverPoint
            vec.Diameter = BinaryResources.GetDouble(8)
            vec.PushForce = BinaryResources.GetDouble(9)
            vec.PushDisplacement = BinaryResources.GetDouble(9)

            If UsePYmultipliers Then
                If Not PYmult Is Nothing Then
                    ' maxno is the highest row index, from the dimension given by
                    ' BinaryResources.GetInt(1).
                    Dim maxno As Integer = PYmult.GetUpperBound(BinaryResources.GetInt(1))

                    vec.PushForce = PYmult(BinaryResources.GetInt(1)).PushForce
                    vec.PushDisplacement = PYmult(BinaryResources.GetInt(1)).PushDisplacement

                    ' A table with upper bound zero has one row, so that row's values apply at
                    ' every depth.
                    If Not maxno = 0 Then
                        If xcoord >= PYmult(maxno).Diameter Then
                            vec.PushForce = PYmult(maxno).PushForce
                            vec.PushDisplacement = PYmult(maxno).PushDisplacement
                        End If

                        For i As Integer = BinaryResources.GetInt(1) To maxno - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                            ' Each comparison becomes 0 or 1 and is checked against
                            ' BinaryResources.GetInt(1). Both must match for this pair to be used,
                            ' and a later matching pair overwrites an earlier one.
                            If If(xcoord >= PYmult(i).Diameter, 0, 1) = BinaryResources.GetInt(1) And If(xcoord <= PYmult(i + BinaryResources.GetInt(0)).Diameter, 0, 1) = BinaryResources.GetInt(1) Then
                                vec.PushForce = GeometryHelpers.Find_VALinBetweenX(xcoord, PYmult(i).Diameter, PYmult(i).PushForce, PYmult(i + BinaryResources.GetInt(0)).Diameter, PYmult(i + BinaryResources.GetInt(0)).PushForce)
                                vec.PushDisplacement = GeometryHelpers.Find_VALinBetweenX(xcoord, PYmult(i).Diameter, PYmult(i).PushDisplacement, PYmult(i + BinaryResources.GetInt(0)).Diameter, PYmult(i + BinaryResources.GetInt(0)).PushDisplacement)
                            End If
                        Next
                    End If
                End If
            End If
            ' The returned point always reports the queried depth, whichever branch ran.
            vec.Diameter = xcoord
            Return (vec)
        End Function

        Public Sub SetPYMult(ByRef Pdepth As Double, ByRef Pmult As Double, ByRef Rdepth As Double)
            ' ReDim without Preserve discards any earlier rows on every call.
            ReDim PYmult(BinaryResources.GetInt(3) - 1)

            PYmult(BinaryResources.GetInt(1)).Diameter = BinaryResources.GetDouble(8)
            ' PushDisplacement takes Pmult and PushForce takes Pdepth, in both rows.
            PYmult(BinaryResources.GetInt(1)).PushDisplacement = Pmult
            PYmult(BinaryResources.GetInt(1)).PushForce = Pdepth

            PYmult(BinaryResources.GetInt(0)).Diameter = Rdepth
            PYmult(BinaryResources.GetInt(0)).PushDisplacement = Pmult
            PYmult(BinaryResources.GetInt(0)).PushForce = Pdepth
        End Sub
    End Class
End Module
