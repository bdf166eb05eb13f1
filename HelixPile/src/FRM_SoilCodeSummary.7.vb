Imports System.IO
Imports HelixPile.UTILITIES_1
Imports System.IO.Path
Imports System.Windows.Forms
Imports System.ComponentModel


Partial Public Class FRM_SoilCodeSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Records which CodeTypeColumn item row cnt has chosen. It finds the item whose text equals
    ''' Slect, searching from index 1, clears that row's _selectionMatrix entries 1 up to the last
    ''' item, then sets the found index True. Update_DGR_UserDSnew later reads that row of the
    ''' matrix to restore the combo text.
    ''' </summary>
    Private Sub GetUserCombListVal(ByRef Slect As String, ByRef cnt As Integer)
        Dim i As Integer
        Dim iselect As Integer = -1
        Dim ln As Integer = CodeTypeColumn.Items.Count - 1
        For i = 1 To ln
            If Slect = CodeTypeColumn.Items(i).ToString Then
                iselect = i
                Exit For
            End If
        Next

        For i = 1 To ln
            _selectionMatrix(cnt, i) = False
        Next

        _selectionMatrix(cnt, iselect) = True
    End Sub

    ''' <summary>
    ''' Asks for an .xlsx target path and passes it to SaveExternalUserCodes; a cancelled dialog
    ''' does nothing, and errors while saving are ignored.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ExtraButton.Click
        Dim sfd As New SaveFileDialog
        sfd.Title = "Choose Excel file"
        sfd.Filter = "Excel files |*.xlsx*"

        Dim res As DialogResult = sfd.ShowDialog(Me)

        If res = Windows.Forms.DialogResult.OK Then
            Dim imPortFile As String = sfd.FileName

            Try

                SaveExternalUserCodes(imPortFile)

            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

    End Sub

    Private Sub DGR_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles SummaryGrid.CellContentClick
        Dim Col = e.ColumnIndex

        ' Column 7 opens FRM_UserLoadComb on this row's code set; the row is refreshed only when
        ' GetVals returns True.
        If Col = 7 Then
            Dim frm As New FRM_UserLoadComb(_rows(e.RowIndex), 1)
            If frm.GetVals Then Call UpdateROWfromCB(e.RowIndex, Me.SummaryGrid, _rows(e.RowIndex), 1)
        End If

    End Sub


End Class
