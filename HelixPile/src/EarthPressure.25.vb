' Finds soil layers in a list by tag or name. It returns either the first matching layer or its
' zero-based index, and gives Nothing or -1 when no layer matches.
Partial Module EarthPressure
    Partial Public Class SoilLayer2

        ''' <summary>
        ''' The tag comparison here is case-sensitive, unlike the index lookup by tag. A Nothing
        ''' list, or a Nothing or empty tag, yields Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef soils As List(Of SoilLayer2), ByRef searchTag As String) As SoilLayer2
            If Not soils Is Nothing Then
                If searchTag <> Nothing Then
                    For Each elm In soils
                        If elm.TAG = searchTag Then
                            Return elm
                        End If
                    Next
                    Return Nothing
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Function
        Public Shared Function ReturnSoilIndexFromName(ByRef soils As List(Of SoilLayer2), ByRef searchName As String) As Integer
            For i As Integer = 0 To soils.Count - 1
                ' Layers whose name is Nothing or empty are skipped. Names compare
                ' case-insensitively, so "Clay" matches "clay", and the first match wins.
                If soils(i).Name <> Nothing Then
                    If soils(i).Name.ToLower = searchName.ToLower Then
                        Return i
                    End If
                End If
            Next
            Return -1
        End Function
        Public Shared Function ReturnSoilIndexFromTag(ByRef soils As List(Of SoilLayer2), ByRef searchTag As String) As Integer
            For i As Integer = 0 To soils.Count - 1
                ' This follows the same rules as the name search, applied to TAG.
                If soils(i).TAG <> Nothing Then
                    If soils(i).TAG.ToLower = searchTag.ToLower Then
                        Return i
                    End If
                End If
            Next
            Return -1
        End Function
    End Class
End Module
