' Gives the surface elevation at a plan point by triangle interpolation on the cached sDtm,
' falling back to the stored elevation of stage LX.
Partial Module SurfaceModel
    Partial Public Class Surface3D
        Public Function GetElevationAtXY(ByRef X As Double, ByRef Y As Double, ByRef LX As Integer) As Double

            Dim DTM As ObbeNiaMark2.Dtm.sDtm = GetDtm()
            If DTM Is Nothing Then Return Zuser(Math.Min(Me.Zuser.GetUpperBound(0), LX))


            Dim E = GetElevationDTM(DTM, X, Y)
            If E IsNot Nothing Then Return E
            ' Stage LX is clamped to the last Zuser entry, so later stages reuse the final
            ' elevation.
            Return Zuser(Math.Min(Me.Zuser.GetUpperBound(0), LX))

        End Function
        ''' <summary>
        ''' Returns an untyped result that is Nothing when no triangle within DTM.VertexSearchRange
        ''' contains the point; only the first triangle found is used.
        ''' </summary>
        Public Function GetElevationDTM(ByRef DTM As ObbeNiaMark2.Dtm.sDtm, ByRef X As Double, ByRef Y As Double)

            Dim p0 As New SlabReinforcement.SlabPoint With {.X = X, .Y = Y}
            Dim P1 As New ObbeNiaMark2.Dtm.sDtmVertexL
            With P1
                .X = p0.X
                .Y = p0.Y
            End With

            Dim T1 As List(Of ObbeNiaMark2.Dtm.sDtmTriangleL) = DTM.FindTriangleContainingPointInRange(P1, True, DTM.VertexSearchRange)

            If T1 IsNot Nothing AndAlso T1.Count > 0 Then
                Return DTM.InterpolatePointElevationInTriangle(P1.X, P1.Y, T1(0).id)

            End If

            Return Nothing

        End Function

    End Class
End Module
