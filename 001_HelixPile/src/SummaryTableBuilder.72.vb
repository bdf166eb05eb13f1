Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Index of the design section whose results DSindex takes: its linked section, when the link
    ''' points at another valid section that is not linked itself; DSindex otherwise. A link that
    ''' can't be followed has its flag cleared.
    ''' </summary>
    Function GetMyDSparent(ByRef DS As DesignSection(), ByRef DSindex As Integer) As Integer

        GetMyDSparent = DSindex
        If DS(DSindex).LinkToDesignSection = True Then
            Dim ChildIndex As Integer = DS(DSindex).LinkIndex
            If ChildIndex > DS.GetUpperBound(0) Or ChildIndex < 0 Then
                DS(DSindex).LinkToDesignSection = False
            ElseIf ChildIndex = DSindex Then
                DS(DSindex).LinkToDesignSection = False
            ElseIf DS(ChildIndex).LinkToDesignSection = True Then
                DS(DSindex).LinkToDesignSection = False
            Else
                GetMyDSparent = ChildIndex
            End If
        End If

    End Function

End Module
