Partial Class SoilData
    Inherits System.Windows.Forms.Form

    Friend WithEvents WaterDepthText As System.Windows.Forms.Label
    Friend WithEvents KoNcMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KpMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents KaCvMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NHammerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LoadMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CurrencyMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AtmMenu As System.Windows.Forms.ContextMenuStrip
End Class
