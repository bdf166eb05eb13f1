''' <summary>
''' Refills a combo box with one entry per stage, labelling unnamed stages by index like "2: Stage"
''' and leaving the box empty when the list is Nothing.
''' </summary>
Module MOD_StageClass
    Sub UpdateStageListComboBox(ByRef ST As List(Of StageListHelpers.StageSettings), ByRef CBX As ComboBox)
        CBX.Items.Clear()
        If ST Is Nothing Then Exit Sub
        Dim I As Integer
        Dim s As String
        For I = 0 To ST.Count - 1
            s = ST(I).Name
            If s = "" Then s = I & ": Stage"
            CBX.Items.Add(s)
        Next
    End Sub




End Module
