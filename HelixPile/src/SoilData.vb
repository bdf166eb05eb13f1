Partial Public Class SoilData
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Integer fields start at 0 when the form is created, so code that reads this before assigning
	''' it gets zero rather than an error.
	''' </summary>
	Private _layerCount2 As Integer
	''' <summary>
	''' This also starts at 0. The declaration sets no range, so any code that uses it as an index
	''' must check the bounds itself.
	''' </summary>
	Private _currentRow As Integer
	''' <summary>
	''' Starts as False when the form is created.
	''' </summary>
	Private _isDirty As Boolean
	''' <summary>
	''' Because this field is declared WithEvents, any handler with a Handles clause on it is
	''' attached when a control is assigned to the field. Assigning a different control detaches the
	''' handler from the old one. Friend access lets any code in the same assembly reach these
	''' controls.
	''' </summary>
	Friend WithEvents SectionHeaderLabel As System.Windows.Forms.Label
	''' <summary>
	''' Click handlers for this item and the other ToolStripMenuItem fields can bind through
	''' Handles, since each field is declared WithEvents.
	''' </summary>
	Friend WithEvents KoJackyMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents KpEstGraphMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents KpEstRankineMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents KpEstCaquotMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Label97 As System.Windows.Forms.Label
	Friend WithEvents KaEstRankineMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents KaEstGraphMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Label98 As System.Windows.Forms.Label
	Friend WithEvents Label99 As System.Windows.Forms.Label
	''' <summary>
	''' A ContextMenuStrip appears only when a control's ContextMenuStrip property points to it or
	''' when Show is called on it.
	''' </summary>
	Friend WithEvents ContextMenu13 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents MenuItem33 As System.Windows.Forms.ToolStripMenuItem
	''' <summary>
	''' TextBox.Text is always a String, and an empty box holds an empty string rather than Nothing.
	''' Any number typed here must be parsed before use.
	''' </summary>
	Friend WithEvents PlTextBox As System.Windows.Forms.TextBox
	Friend WithEvents FourthLabel As System.Windows.Forms.Label
	Friend WithEvents FifthLabel As System.Windows.Forms.Label
	Friend WithEvents Label102 As System.Windows.Forms.Label
	Friend WithEvents ContextMenu14 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents FromGraphsMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Fhwa2003MenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem36 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem37 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem38 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem39 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents EFromNsptMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents EFromQcMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents E25NsptMpaMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem43 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem44 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents Eur3XEloadMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents AtmMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents EFromDrMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContextMenu18 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents EuSuWithPiocrMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContextMenu19 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents FrFrcvMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FrFrcvSecondMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents FrFrcvThirdMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ContextMenu20 As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents MenuItem52 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem53 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem54 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuItem55 As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ClaySoftMenu As System.Windows.Forms.ContextMenuStrip
	Friend WithEvents ClaySoftV04MenuItem As System.Windows.Forms.ToolStripMenuItem
	''' <summary>
	''' Child controls placed inside a Panel move and hide together with the panel.
	''' </summary>
	Friend WithEvents BottomFooterPanel As System.Windows.Forms.Panel
	Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
	''' <summary>
	''' Stays False unless it is set. The caller can read it after the dialog closes, and a plain
	''' field can still be read after the form is disposed.
	''' </summary>
	Public UserHasClickedOK As Boolean
	''' <summary>
	''' Stays Nothing until a container is assigned.
	''' </summary>
	Private _components As System.ComponentModel.IContainer
	''' <summary>
	''' SelectedIndex is -1 when nothing is selected. Code that reads an item by that index must
	''' check for -1 first.
	''' </summary>
	Friend WithEvents LayerListBox As System.Windows.Forms.ListBox
	''' <summary>
	''' One ToolTip instance can serve many controls, with separate text set for each through
	''' SetToolTip.
	''' </summary>
	Friend WithEvents ToolTipHints As System.Windows.Forms.ToolTip
	''' <summary>
	''' Calling SetError with an empty message removes that control's error icon.
	''' </summary>
	Friend WithEvents InputErrors As System.Windows.Forms.ErrorProvider
	''' <summary>
	''' A HelpProvider shows the help set for a control when F1 is pressed while that control has
	''' focus.
	''' </summary>
	Friend WithEvents HelpInfo As System.Windows.Forms.HelpProvider
	Friend WithEvents InfoLabelOne As System.Windows.Forms.Label
	Friend WithEvents InfoLabelTwo As System.Windows.Forms.Label
	''' <summary>
	''' Like the other TextBox fields, this one raises TextChanged for each edit, including edits
	''' made from code.
	''' </summary>
	Friend WithEvents DefaultValueText As System.Windows.Forms.TextBox
	Friend WithEvents CTextBox As System.Windows.Forms.TextBox
	Friend WithEvents GdTextBox As System.Windows.Forms.TextBox
	Friend WithEvents CLabel As System.Windows.Forms.Label
	Friend WithEvents GtTextBox As System.Windows.Forms.TextBox
	Friend WithEvents FieldLabelOne As System.Windows.Forms.Label
	Friend WithEvents FieldLabelTwo As System.Windows.Forms.Label
	Friend WithEvents FieldLabelThree As System.Windows.Forms.Label
	Friend WithEvents FieldLabelFour As System.Windows.Forms.Label
	Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
	Friend WithEvents FieldLabelFive As System.Windows.Forms.Label
	''' <summary>
	''' A Button raises Click from both the mouse and the keyboard, so one handler covers both.
	''' </summary>
	Friend WithEvents ColorButton As System.Windows.Forms.Button
	''' <summary>
	''' Checked holds a Boolean, and CheckedChanged is raised only when that value actually changes.
	''' </summary>
	Friend WithEvents UseVariationCheck As System.Windows.Forms.CheckBox
	Friend WithEvents VaryLabel As System.Windows.Forms.Label
End Class
