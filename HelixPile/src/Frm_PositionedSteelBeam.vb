' Edits a positioned steel beam in a modal dialog. The constructor copies the beam's centroid,
' section designation and interior flag into the controls, then shows the form. It writes the
' edited values back only after OK sets GetVals. While the dialog is open, the edit and import
' buttons change or replace the beam's steel section in place.
Imports System.Windows.Forms

Public Class FRM_PositionedSteelBeam

    Public GetVals As Boolean
    Dim BeamPos As SectionModule.PositionedSteelBeam


    Public Sub New(ByRef BM As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BeamPos = BM

        FirstUnitLabel.Text = CountryLookup.GeneralInfo().LTx
        SecondUnitLabel.Text = CountryLookup.GeneralInfo().LTx


        UpdateFRM(BeamPos)
        ' ShowDialog blocks until OK or Cancel hides the form, so GetVals is read only after the
        ' user has finished.
        Me.ShowDialog()


        If GetVals = True Then
            GetFRM(BM)
        End If

    End Sub
    ' The beam's place in the section (the two length boxes), its section and whether it is
    ' interior, shown and read back.
    Private Sub UpdateFRM(ByRef B As SectionModule.PositionedSteelBeam)
        FirstValueBox.Text = B.CentroidX
        SecondValueBox.Text = B.CentroidY
        BeamNameBox.Text = B.SteelSection.DES
        ConfirmCheckBox.Checked = B.IsInterior
    End Sub
    Private Sub GetFRM(ByRef BM As Object)
        ' CDbl throws if a box holds text that is not a number.
        BeamPos.CentroidX = CDbl(FirstValueBox.Text)
        BeamPos.CentroidY = CDbl(SecondValueBox.Text)
        BeamPos.IsInterior = ConfirmCheckBox.Checked
        ' Assigning back through the ByRef parameter hands the edited beam to the constructor's
        ' caller.
        BM = BeamPos
    End Sub
    Private Sub BTNOk_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles OkButton.Click

        GetVals = True

        Me.Hide()

    End Sub
    Private Sub BTN_HYDinner_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles HydinnerButton.Click


        Dim _frm = New FRM_SteelBeam(BeamPos.SteelSection, True, True, True, False)

        ' The name box is refreshed only when the section form reports GetValues.
        If _frm.GetValues Then
            BeamNameBox.Text = BeamPos.SteelSection.DES
        End If


    End Sub

    Private Sub BTNCancel_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CancelButton.Click

        Me.Hide()

    End Sub

    Private Sub BTN_Import_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ImportButton.Click

        Dim _frm = New FRM_AnchorDataBase()
        If _frm.PassValues Then

            ' The chosen database entry is copied into the existing section, and the beam is then
            ' marked interior, with the check box kept in step.
            _frm.PassToBeam(BeamPos.SteelSection)

            BeamNameBox.Text = BeamPos.SteelSection.Name
            BeamPos.IsInterior = True

            ConfirmCheckBox.Checked = True

        End If
    End Sub

    Private Sub BTN_IMPORT_DIP_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ImportDipButton.Click


        Dim beam As SteelBeamXml.SteelBeamSection = New SteelBeamXml.SteelBeamSection
        Dim _frm = New FRM_DuctileIronPiles(beam)


        If _frm.GetVALS = True Then

            ' Here the section is replaced by the new one that the ductile iron form filled.
            BeamPos.SteelSection = beam

            BeamNameBox.Text = BeamPos.SteelSection.Name
            BeamPos.IsInterior = True

        End If


    End Sub
End Class
