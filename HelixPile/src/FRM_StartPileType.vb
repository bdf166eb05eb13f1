''' <summary>
''' Represents a form used for inputting or modifying the start type attributes of a pile.
''' </summary>
Public Class FRM_StartPileType
    ''' <summary>
    ''' Pile type
    ''' </summary>
    Public StartPTYPE As Integer
    ''' <summary>
    ''' True if inputs are collected
    ''' </summary>
    Public GetVals As Boolean

    Public Sub New(ByRef IsHelical As Boolean, ByRef PTYPE_NH As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If IsHelical Then
            PileShapeCombo.SelectedIndex = NumericConstants.GetInt(1)
        Else
            PileShapeCombo.SelectedIndex = NumericConstants.GetInt(0)
        End If

        If Not AppState.IsPileTypes_NHMode Then
            PileShapeCombo.SelectedIndex = NumericConstants.GetInt(1)
            PileShapeCombo.Enabled = NumericConstants.GetInt(1) <> 0
        Else

            If Not AppState.IsPileTypes_HMode Then
                PileShapeCombo.Enabled = NumericConstants.GetInt(1) <> 0
            End If
        End If

        PileTypeCombo.SelectedIndex = Math.Max((PTYPE_NH - NumericConstants.GetInt(0)), NumericConstants.GetInt(1))
        'set value
        ShowDialog()

        'collect data
        If GetVals Then
            StartPTYPE = PileTypeCombo.SelectedIndex + NumericConstants.GetInt(0)
            If PileShapeCombo.SelectedIndex = 0 Then
                StartPTYPE = -1
            End If
            If AppState.IsPileTypes_NHMode And If(AppState.IsPileTypes_HMode, 1, 0) = NumericConstants.GetInt(1) Then
                StartPTYPE = NumericConstants.GetInt(0)
            End If
        End If
    End Sub

    Private Sub BTN_Continue_Click(sender As Object, e As EventArgs) Handles ContinueButton.Click
        GetVals = NumericConstants.GetInt(0) <> 0
        Hide()
    End Sub

    Private Sub HsectionType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PileShapeCombo.SelectedIndexChanged

        Select Case PileShapeCombo.SelectedIndex
            Case 0
                TypePanel.Visible = NumericConstants.GetInt(1) <> 0
            Case NumericConstants.GetInt(0)
                TypePanel.Visible = NumericConstants.GetInt(0) <> 0
        End Select

    End Sub
End Class
