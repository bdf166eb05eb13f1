Partial Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SetLeftElMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LeftElMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ResetGlbLevelMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FifthMenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents LeftBenchMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RightBenchMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents LeftSlopeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RightSlopeMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents OptionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents InfoLabel1 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel2 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel3 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel4 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel5 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel6 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel7 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel8 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel9 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel10 As System.Windows.Forms.Label
    Friend WithEvents InfoLabel11 As System.Windows.Forms.Label
    Friend WithEvents GridContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMenuItem12 As System.Windows.Forms.MenuItem
End Class
