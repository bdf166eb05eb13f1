''' <summary>
''' Builds a modal checked list from parallel lists of display texts and IDs, pre-checks entries
''' whose ID is already selected, and after OK replaces the selected-ID list in place with the
''' checked IDs; the constructor fills, shows and reads back.
''' </summary>
Public Class FRM_SelectMultipleStrings
    ''' <summary>
    ''' Set only by OK, so Cancel or closing the window leaves the selection unchanged.
    ''' </summary>
    Public GetVals As Boolean

    Friend Sub New(ByRef AllItems As List(Of String), ByRef IDItems As List(Of String), ByRef AddedItems As List(Of String))

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
        UpdateChkBox(AllItems, IDItems, AddedItems, ItemList)
        Me.ShowDialog()
        If GetVals Then
            AddedItems.Clear()
            For i = 0 To ItemList.CheckedItems.Count - 1
                ' Indices map to IDs by position, because items were added in ID order.
                Dim SI As Integer = ItemList.CheckedIndices(i)
                If SI >= 0 Then
                    If SI < IDItems.Count Then
                        AddedItems.Add(IDItems(SI))
                    End If
                End If
            Next
        End If
    End Sub
    Private Sub UpdateChkBox(ByRef AllItems As List(Of String),
                             ByRef IDItems As List(Of String),
                             ByRef AddedItems As List(Of String),
                             ByRef ListBox As CheckedListBox)
        ListBox.Items.Clear()
        For i = 0 To AllItems.Count - 1
            ' Texts without a matching ID are skipped, keeping item indices aligned with ID
            ' indices.
            If i < IDItems.Count Then
                ListBox.Items.Add(AllItems(i))
                If AddedItems.Contains(IDItems(i)) Then
                    ListBox.SetItemChecked(i, True)
                End If
            End If
        Next
    End Sub
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

End Class
