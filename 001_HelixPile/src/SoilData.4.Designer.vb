Partial Class SoilData
    Inherits System.Windows.Forms.Form

    Friend WithEvents WaterDepthText As System.Windows.Forms.Label
    Friend WithEvents KoNcMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _koJackyItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KpMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _kpEstGraphItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _kpEstRankineItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _kpEstCaquotItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KaCvMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _estKaRankineItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _estKaGraphItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NHammerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _fromGraphsItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _fhwa2003Item As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _eFromNsptItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _eFromQcItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _e25NsptMpaItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurrencyMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _eur3XEloadItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AtmMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _atmItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _eFromDrItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _euSuWithPiocrItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _frFrcvItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _frFrcvSecondItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _frFrcvThirdItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _claySoftV04Item As System.Windows.Forms.ToolStripMenuItem
End Class
