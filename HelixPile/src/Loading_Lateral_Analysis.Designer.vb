Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Loading_Lateral_Analysis
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.AnalysisLabel = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'AnalysisLabel
    '
    Me.AnalysisLabel.AutoSize = NumericConstants.GetInt(0) <> 0
    Me.AnalysisLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(321), NumericConstants.GetInt(78))
    Me.AnalysisLabel.Name = StringResources.Decode("", 60238)
    Me.AnalysisLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(284), NumericConstants.GetInt(24))
    Me.AnalysisLabel.TabIndex = NumericConstants.GetInt(1)
    Me.AnalysisLabel.Text = StringResources.Decode("", 63310)
    '
    'Loading_Lateral_Analysis
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
    Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
    Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
    Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(1544), NumericConstants.GetInt(376))
    Me.ControlBox = NumericConstants.GetInt(1) <> 0
    Me.Controls.Add(Me.AnalysisLabel)
    Me.Name = StringResources.Decode("", 61286)
    Me.StartPosition = CType(NumericConstants.GetInt(0), System.Windows.Forms.FormStartPosition)
    Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)
    Me.PerformLayout()

  End Sub

  Friend WithEvents AnalysisLabel As Label
End Class
