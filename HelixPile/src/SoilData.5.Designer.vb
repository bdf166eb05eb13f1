Partial Class SoilData
    Inherits System.Windows.Forms.Form

    Friend WithEvents ClaySoftV04MenuItem1 As ToolStripMenuItem
    Friend WithEvents ClaySoftV04MenuItem2 As ToolStripMenuItem
    Friend WithEvents ClaySoftV04MenuItem3 As ToolStripMenuItem
    Friend WithEvents ClaySoftV04MenuItem4 As ToolStripMenuItem
    Friend WithEvents ClaySoftV04MenuItem5 As ToolStripMenuItem
    Friend WithEvents ClaySoftContextMenu As ContextMenuStrip
    Friend WithEvents GravelCmsecMenuItem1 As ToolStripMenuItem
    Friend WithEvents GravelCmsecMenuItem2 As ToolStripMenuItem
    Friend WithEvents GravelCmsecMenuItem3 As ToolStripMenuItem
    Friend WithEvents GravelCmsecMenuItem4 As ToolStripMenuItem
    Friend WithEvents GravelCmsecMenuItem5 As ToolStripMenuItem
    Friend WithEvents GravelCmsecMenuItem6 As ToolStripMenuItem
    Friend WithEvents PrimaryContextMenu As ContextMenuStrip
    Friend WithEvents ExtraMenuItem1 As ToolStripMenuItem
    Friend WithEvents ExtraMenuItem2 As ToolStripMenuItem
    Friend WithEvents SecondaryContextMenu As ContextMenuStrip
    Friend WithEvents StandardMenuItem1 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem2 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem3 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem4 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem5 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem6 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem7 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem8 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem9 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem10 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem11 As ToolStripMenuItem
    Friend WithEvents StandardMenuItem12 As ToolStripMenuItem
    Friend WithEvents EstimateMenu As ContextMenuStrip
    Friend WithEvents ZeroSetMenuItem As ToolStripMenuItem

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents MainTabs As TabControl
    Friend WithEvents TabPageOne As TabPage
    Friend WithEvents TabPageTwo As TabPage
    Friend WithEvents TabPageThree As TabPage
    Friend WithEvents TabPageFour As TabPage
    Friend WithEvents NewSoilButton As Elegant.Ui.Button
    Friend WithEvents CopyButton As Elegant.Ui.Button
    Friend WithEvents PasteButton As Elegant.Ui.Button
    Friend WithEvents DeleteSoilButton As Elegant.Ui.Button
    Friend WithEvents ButtonThree As Elegant.Ui.Button
    Friend WithEvents ButtonEight As Elegant.Ui.Button
    Friend WithEvents SuEstimateButton As Elegant.Ui.Button
    Friend WithEvents CEstimateButton As Elegant.Ui.Button
    Friend WithEvents FRpeakEstimateButton As Elegant.Ui.Button


End Class
