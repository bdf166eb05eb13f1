' Adds one button field to the main form, available for event handling.
Partial Public Class FRM_Main

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses in this partial class bind to the button's events.
    ''' </summary>
    Private WithEvents PilePluggingButton As Elegant.Ui.Button
End Class
