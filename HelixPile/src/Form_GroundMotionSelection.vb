' Edits a working copy of a GMselection in a dialog and writes it back to the caller's object only
' when OK is pressed. The constructor keeps the original, takes the object returned by copyMe,
' fills the controls, then presets the combos and radio button. Building a spectrum recomputes the
' copy's Eurocode spectrum and motion count, then refreshes the form. Picking an interval redraws
' the chart for that PGA, and Cancel closes without touching the original.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting

Public Class Form_GroundMotionSelection
    Sub New(ByRef groundmotionSelection As GMselection)
        ' This call is required by the designer.
        InitializeComponent()

        'Save the original object
        myGMselection = groundmotionSelection

        ' Copy the NTC of the prj into the current Form.  
        myGMselectionLocal = groundmotionSelection.copyMe
        '****************************************
        '----Update Prj and Form -----------------
        UpdateForm()
        ' These run after UpdateForm, so they override whatever it set and pick the second entry
        ' of each combo.
        Me.TypeCombo.SelectedIndex = 1
        Me.CategoryCombo.SelectedIndex = 1
        Me.FirstOptionRadio.Checked = True

    End Sub
    Private myGMselectionLocal As New GMselection 'new parameters encoded in the form
    Private myGMselection As GMselection 'original parameters of the NTC application

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BuildSpectrumButton.Click

        ' The combo indexes are passed straight through, so item order in each combo must match
        ' what EurocodeSpectrum expects.
        myGMselectionLocal.responseSpectrum.EurocodeSpectrum(TypeCombo.SelectedIndex, 0, CategoryCombo.SelectedIndex)
        ' CDbl throws on empty or non-numeric text, and the spectrum above is already rebuilt by
        ' then.
        myGMselectionLocal.NumberofGMsPerPga = CDbl(Me.GmsCountBox.Text)
        UpdateForm()

    End Sub
    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        'export the inputs to the original object
        Me.myGMselection.ModifyTo(Me.myGMselectionLocal)
        Me.Close()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
    Public Sub UpdateForm()

        'clear Combo box
        If myGMselectionLocal.SelectionCompleted Then
            Me.IntervalGroup.Enabled = True

            'Insert items into the ComboBox.
            IntervalCombo.Items.Clear()
            For i As Integer = 0 To myGMselectionLocal.PgaIntervals.Count - 1
                IntervalCombo.Items.Add(CStr(myGMselectionLocal.PgaIntervals(i)) & " s")
            Next

            ' This raises SelectedIndexChanged, which plots the first interval; PgaIntervals must
            ' not be empty here.
            Me.IntervalCombo.SelectedIndex = 0

            Me.FirstPgaBox.Text = myGMselectionLocal.PgaIntervals(0)
            Me.LastPgaBox.Text = myGMselectionLocal.PgaIntervals(myGMselectionLocal.PgaIntervals.Count - 1)
            ' Counts gaps between values, so five PGA values show four intervals.
            Me.IntervalCountBox.Text = myGMselectionLocal.PgaIntervals.Count - 1

            Me.GmsCountBox.Text = myGMselectionLocal.NumberofGMsPerPga

        Else
            Me.IntervalGroup.Enabled = False
        End If

    End Sub


    Private Sub Combo_PgaInterval_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IntervalCombo.SelectedIndexChanged
        If myGMselectionLocal.SelectionCompleted Then
            Dim pgaInterval = myGMselectionLocal.PgaIntervals(Me.IntervalCombo.SelectedIndex)
            ' Clearing first stops the previous interval's curves from stacking.
            Me.MotionChart.Series.Clear()
            myGMselectionLocal.responseSpectrum.chartPlot(Me.MotionChart, pgaInterval, "Response Spectrum", False, Color.Black)
            myGMselectionLocal.PgaIntervals(Me.IntervalCombo.SelectedIndex) = pgaInterval
            ' GMbuckets is indexed in step with PgaIntervals.
            myGMselectionLocal.GMbuckets(Me.IntervalCombo.SelectedIndex).PlotInChart(Me.MotionChart)
        End If

    End Sub


End Class
