' Declares the fields of a designer-maintained partial main window derived from Form: three
' dictionaries that each map a TabPage to the child form shown for it, one map per view kind; a
' few public Boolean flags; a private recent-file list; and the controls, menus and dialogs the
' window owns. Every control field is declared WithEvents, so a method with a Handles clause on
' one of these fields attaches to whichever instance the field currently holds.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the FormMainNew hosted by a tab page. TabPage does not override equality, so keys
    ''' match by reference; a recreated page needs a new entry, and indexing a page that has no
    ''' entry throws KeyNotFoundException.
    ''' </summary>
    Public tabFormHash As Dictionary(Of System.Windows.Forms.TabPage, FormMainNew)
    ''' <summary>
    ''' Same lookup for plan-drawing forms. The three maps are separate objects, so one page can
    ''' have an entry in any, all or none of them.
    ''' </summary>
    Public tabFormHashPlan As Dictionary(Of System.Windows.Forms.TabPage, FRM_DrawPlanNew)
    ''' <summary>
    ''' Same lookup for 3D view forms; like the others, it is Nothing until a Dictionary is assigned
    ''' to it.
    ''' </summary>
    Public tabFormHash3D As Dictionary(Of System.Windows.Forms.TabPage, FRM_3DVIEW)
    ''' <summary>
    ''' Boolean fields start False until code sets them.
    ''' </summary>
    Public FileIsSaveAs As Boolean
    Public MyTabsAreUpdatingNow As Boolean

    ''' <summary>
    ''' Dim at class level makes this field Private. It starts as Nothing, so a List must be
    ''' assigned before any Add or enumeration.
    ''' </summary>
    Dim _recentFileList As List(Of RecentFile)
    Public DynVideoPause As Boolean

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Reassigning a WithEvents field detaches Handles-bound handlers from the old object and
    ''' attaches them to the new one; setting it to Nothing leaves those handlers unattached.
    ''' </summary>
    Friend WithEvents FormFrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents DesignSectionTabs As System.Windows.Forms.TabControl
    Friend WithEvents DesignSectionList As System.Windows.Forms.ListView
    ''' <summary>
    ''' A ColumnHeader takes effect only once it is added to a ListView's Columns collection, and it
    ''' is visible only in the Details view.
    ''' </summary>
    Friend WithEvents FirstColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SecondColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ThirdColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents FourthColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents SectionTree As System.Windows.Forms.TreeView
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents SectionIcons As System.Windows.Forms.ImageList
    Friend WithEvents SectionPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents FifthColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListContextMenu As Elegant.Ui.PopupMenu
    Friend WithEvents TreeContextMenu As Elegant.Ui.PopupMenu
    Friend WithEvents ToolbarContextMenu As Elegant.Ui.PopupMenu
    Friend WithEvents RibbonContextMenu As Elegant.Ui.PopupMenu
    Friend WithEvents GridContextMenu As Elegant.Ui.PopupMenu
    ''' <summary>
    ''' The ToolStripMenuItem fields that follow show in a strip only after they are added to that
    ''' strip's Items collection.
    ''' </summary>
    Friend WithEvents SectionsContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditSectionsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddDesignSectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAsNewSectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewSectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainApplicationMenu As Elegant.Ui.ApplicationMenu
    Friend WithEvents MainRightPaneMenu As Elegant.Ui.ApplicationMenuRightPanePopupMenu
    Friend WithEvents SecondaryContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ActionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PilePopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents BoringPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents SoilPopupMenu As Elegant.Ui.PopupMenu
    ''' <summary>
    ''' A file dialog's FileName is meaningful only after ShowDialog returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents SaveProjectDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenProjectDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SecondaryRightPaneMenu As Elegant.Ui.ApplicationMenuRightPanePopupMenu
    Friend WithEvents ExtraColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolbarImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolbarPopupMenu As Elegant.Ui.PopupMenu

    Friend WithEvents MainPopupMenu As Elegant.Ui.PopupMenu
    Friend WithEvents FirstSeparator6 As Elegant.Ui.Separator
    ''' <summary>
    ''' Unlike the plain Button fields, a ToggleButton keeps a pressed or unpressed state between
    ''' clicks.
    ''' </summary>
    Friend WithEvents DisturbanceToggle As Elegant.Ui.ToggleButton
    Friend WithEvents DisturbanceFactorsButton As Elegant.Ui.Button
    Friend WithEvents SecondSeparator6 As Elegant.Ui.Separator
    Friend WithEvents TipBearingFactorsToggle As Elegant.Ui.ToggleButton
    Friend WithEvents TipResponseFactorsButton As Elegant.Ui.Button
    Friend WithEvents ImportDingoExcelButton As Elegant.Ui.Button
    Friend WithEvents ExportDeepFndJsonButton As Elegant.Ui.Button
    Friend WithEvents ImportMultipleDingoButton As Elegant.Ui.Button
    Friend WithEvents ImportMultipleDeepFndButton As Elegant.Ui.Button
    Friend WithEvents FlattenJsonFilesButton As Elegant.Ui.Button
    Friend WithEvents ImportFhwaDbButton As Elegant.Ui.Button
    Friend WithEvents FitBestBoringButton As Elegant.Ui.Button
    Friend WithEvents BatchImportFhwaButton As Elegant.Ui.Button
    Friend WithEvents ThirdSeparator4 As Elegant.Ui.Separator
    Friend WithEvents FourthSeparator3 As Elegant.Ui.Separator
    Friend WithEvents JsonOnlyCptToggle As Elegant.Ui.ToggleButton
    Friend WithEvents FifthSeparator2 As Elegant.Ui.Separator
    Friend WithEvents JsonOnlyCptSptToggle As Elegant.Ui.ToggleButton
    ''' <summary>
    ''' A SplitButton has a clickable main part and a separate part that opens its drop-down.
    ''' </summary>
    Friend WithEvents AiChatSplitButton As Elegant.Ui.SplitButton
    Friend WithEvents TexasConeFrictionToggle As Elegant.Ui.ToggleButton
    Friend WithEvents SixthSeparator2 As Elegant.Ui.Separator
    Friend WithEvents StandardCanButton As Elegant.Ui.Button
    Friend WithEvents MainRibbonGroup2 As Elegant.Ui.RibbonGroup
    Friend WithEvents WorkshopsButton As Elegant.Ui.Button
    Friend WithEvents ImportLoadsRobotButton As Elegant.Ui.Button
    Friend WithEvents DingoImportMultButton As Elegant.Ui.Button
    Friend WithEvents PilotDbBrowseButton As Elegant.Ui.Button
    Friend WithEvents PilotImportMultipleButton As Elegant.Ui.Button
    Friend WithEvents PilotFixOldMetricButton As Elegant.Ui.Button
    ''' <summary>
    ''' A DropDown opens an attached popup, such as the PopupMenu declared next.
    ''' </summary>
    Friend WithEvents MainDropDown2 As Elegant.Ui.DropDown
    Friend WithEvents SecondPopupMenu3 As Elegant.Ui.PopupMenu
    Friend WithEvents EstTipPropToggle As Elegant.Ui.ToggleButton
    Friend WithEvents IgnoreSamplePointsToggle As Elegant.Ui.ToggleButton
    Friend WithEvents ImportSoilsButton As Elegant.Ui.Button
End Class
