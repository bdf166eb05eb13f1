''' <summary>
''' Lets the user choose between a helical and a non-helical pile and keeps the section options in
''' step with that choice. Loading the form checks the non-helical radio, unchecks the helical one
''' and writes 18 into the SectionType box. Both radio handlers apply the same rule: SectionGroup is
''' enabled only while NonHelicalRadio is unchecked. Either radio's change event therefore gives the
''' same result. When the load assignments change a radio's state, these handlers run, so the form
''' opens with SectionGroup disabled.
''' </summary>
Public Class FRM_selectsectiontype
#Region "CONSTANTS"
    Private Const CONCRETEROUND As String = "Concrete Circular"
    Private Const CONCRETERECT As String = "Concrete Rectangular"
    Private Const CONCRETEOCTAGONAL As String = "Concrete Octagon"
    Private Const STEELI As String = "Steel I beam"
    Private Const STEELROUNDPIPE As String = "Steel Circular Pipe"
    Private Const STEELROUND As String = "Steel Solid Circular Beam"
    Private Const STEELRECTPIPE As String = "Steel Rectangular Tubular"
    Private Const STEELRECT As String = "Steel Solid Rectangular"
#End Region

    Private Sub selectsectiontype_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.HelicalRadio.Checked = False
        Me.NonHelicalRadio.Checked = True
        Me.SectionType.Text = 18.ToString
    End Sub

    Private Sub helicalpileRB_CheckedChanged(sender As Object, e As EventArgs) Handles HelicalRadio.CheckedChanged
        If Me.NonHelicalRadio.Checked Then
            Me.SectionGroup.Enabled = False
        Else
            Me.SectionGroup.Enabled = True
        End If
    End Sub

    Private Sub NonHelicalPileRB_CheckedChanged(sender As Object, e As EventArgs) Handles NonHelicalRadio.CheckedChanged
        If Me.NonHelicalRadio.Checked Then
            Me.SectionGroup.Enabled = False
        Else
            Me.SectionGroup.Enabled = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles ConfirmButton.Click

    End Sub
End Class
