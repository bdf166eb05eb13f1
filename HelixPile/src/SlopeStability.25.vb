' Three functions build command text by joining a caller-supplied prefix COMPS, the parameter
' index and a suffix, chosen by a direction code. A code of -1 or 1 yields one segment each, 0
' yields both segments back to back with no separator, and any other code yields an empty string.
' The functions share no state, and each result depends only on its arguments.
Partial Module SlopeStability

    Public Function PAR_CHANGEcommand_UBEHAVI(ByRef COMM() As Boolean, ByRef INDEXES As BoringHelpers.Boring, ByVal PAR_INDEX As Integer, ByRef OptBase As SoilChangeFunctions.SoilChange, _
                                          ByRef DIRECT As Integer, ByRef COMPS As String) As String
        Dim TYP_STIFF As String
        Dim RETURN_STR As String = ""
        Dim stpar2 As Integer = PAR_INDEX
        ' Nothing is emitted unless the flag at position DIRECT is set, so DIRECT must be a valid
        ' index into COMM.
        If COMM(DIRECT) = True Then
            ' If VAR matches neither resource value, TYP_STIFF stays Nothing and adds no text to
            ' the result.
            If OptBase.VAR = BinaryResources.GetInt(22) Then
                TYP_STIFF = "R"
            End If
            If OptBase.VAR = BinaryResources.GetInt(23) Then
                TYP_STIFF = "K"
            End If
            Select Case OptBase.TYPE
                Case -1
                    RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "" & TYP_STIFF & ""
                ' For code 0 the same segment is appended twice, so COMPS "P", index 3 and
                ' TYP_STIFF "K" give "P3KP3K".
                Case 0
                    RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "" & TYP_STIFF & ""
                    RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "" & TYP_STIFF & ""
                Case 1
                    RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "" & TYP_STIFF & ""
            End Select
        End If
        Return If(RETURN_STR <> "", RETURN_STR, "")
    End Function
    Public Function PAR_CHANGEcommand_PERM(ByRef INDEXES As BoringHelpers.Boring, ByVal PAR_INDEX As Integer, ByRef OptBase As SoilChangeFunctions.SoilChange, ByRef COMPS As String) As String
        Dim RETURN_STR As String = ""
        Dim stpar2 As Integer = PAR_INDEX
        Select Case OptBase.TYPE
            Case -1
                RETURN_STR = RETURN_STR & "O" & COMPS & stpar2 & "L" & OptBase.VAL & ""
            ' For code 0 the L segment comes before the D segment, so COMPS "X", index 2 and VAL 5
            ' give "OX2L5OX2D5".
            Case 0
                RETURN_STR = RETURN_STR & "O" & COMPS & stpar2 & "L" & OptBase.VAL & ""
                RETURN_STR = RETURN_STR & "O" & COMPS & stpar2 & "D" & OptBase.VAL & ""
            Case 1
                RETURN_STR = RETURN_STR & "O" & COMPS & stpar2 & "D" & OptBase.VAL & ""
        End Select
        Return If(RETURN_STR <> "", RETURN_STR, "")
    End Function
    ''' <summary>
    ''' This function takes the direction from DIR_INDEX and the value from comm rather than from a
    ''' SoilChange.
    ''' </summary>
    Public Function PAR_CHANGEcommand_PERM_BASE(ByRef INDEXES As BoringHelpers.Boring, ByVal PAR_INDEX As Integer, ByRef DIR_INDEX As Integer, ByRef comm As Double, ByRef COMPS As String) As String
        Dim RETURN_STR As String = ""
        Dim stpar2 As Integer = PAR_INDEX
        Select Case DIR_INDEX
            Case -1
                RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "L,L" & comm & ""
            Case 0
                RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "L,L" & comm & ""
                RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "L,D" & comm & ""
            Case 1
                RETURN_STR = RETURN_STR & "" & COMPS & stpar2 & "L,D" & comm & ""
        End Select
        Return If(RETURN_STR <> "", RETURN_STR, "")
    End Function

End Module
