<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_AbutmentBody
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.FirstTab = New System.Windows.Forms.TabPage()
        Me.RightGroup = New System.Windows.Forms.GroupBox()
        Me.RightInputA = New System.Windows.Forms.TextBox()
        Me.RightLabelA = New System.Windows.Forms.Label()
        Me.RightNoteLabel = New System.Windows.Forms.Label()
        Me.RightInputB = New System.Windows.Forms.TextBox()
        Me.RightLabelB = New System.Windows.Forms.Label()
        Me.RightInputC = New System.Windows.Forms.TextBox()
        Me.RightInputD = New System.Windows.Forms.TextBox()
        Me.RightLabelD = New System.Windows.Forms.Label()
        Me.RightNoteLabel2 = New System.Windows.Forms.Label()
        Me.RightInputE = New System.Windows.Forms.TextBox()
        Me.RightInputF = New System.Windows.Forms.TextBox()
        Me.RightLabelE = New System.Windows.Forms.Label()
        Me.RightLabelF = New System.Windows.Forms.Label()
        Me.RightInputG = New System.Windows.Forms.TextBox()
        Me.LeftGroup = New System.Windows.Forms.GroupBox()
        Me.LeftLabelA = New System.Windows.Forms.Label()
        Me.LeftLabelB = New System.Windows.Forms.Label()
        Me.LeftInputA = New System.Windows.Forms.TextBox()
        Me.LeftInputB = New System.Windows.Forms.TextBox()
        Me.LeftLabelC = New System.Windows.Forms.Label()
        Me.LeftLabelD = New System.Windows.Forms.Label()
        Me.LeftInputC = New System.Windows.Forms.TextBox()
        Me.LeftInputD = New System.Windows.Forms.TextBox()
        Me.LeftLabelE = New System.Windows.Forms.Label()
        Me.LeftLabelF = New System.Windows.Forms.Label()
        Me.LeftInputE = New System.Windows.Forms.TextBox()
        Me.LeftInputF = New System.Windows.Forms.TextBox()
        Me.LeftLabelG = New System.Windows.Forms.Label()
        Me.LeftLabelH = New System.Windows.Forms.Label()
        Me.LeftInputG = New System.Windows.Forms.TextBox()
        Me.LeftInputH = New System.Windows.Forms.TextBox()
        Me.SecondTab = New System.Windows.Forms.TabPage()
        Me.MainTabs.SuspendLayout()
        Me.FirstTab.SuspendLayout()
        Me.RightGroup.SuspendLayout()
        Me.LeftGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.FirstTab)
        Me.MainTabs.Controls.Add(Me.SecondTab)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainTabs.Location = New System.Drawing.Point(1, 1102)
        Me.MainTabs.Name = "MainTabs"
        Me.MainTabs.SelectedIndex = 1
        Me.MainTabs.Size = New System.Drawing.Size(348, 1085)
        Me.MainTabs.TabIndex = 15
        '
        'FirstTab
        '
        Me.FirstTab.BackColor = System.Drawing.SystemColors.Control
        Me.FirstTab.Controls.Add(Me.RightGroup)
        Me.FirstTab.Controls.Add(Me.LeftGroup)
        Me.FirstTab.Location = New System.Drawing.Point(15, 68)
        Me.FirstTab.Name = "FirstTab"
        Me.FirstTab.Padding = New System.Windows.Forms.Padding(2)
        Me.FirstTab.Size = New System.Drawing.Size(807, 432)
        Me.FirstTab.TabIndex = 1
        Me.FirstTab.Text = "Опоры и берма"
        '
        'RightGroup
        '
        Me.RightGroup.Controls.Add(Me.RightInputA)
        Me.RightGroup.Controls.Add(Me.RightLabelA)
        Me.RightGroup.Controls.Add(Me.RightNoteLabel)
        Me.RightGroup.Controls.Add(Me.RightInputB)
        Me.RightGroup.Controls.Add(Me.RightLabelB)
        Me.RightGroup.Controls.Add(Me.RightInputC)
        Me.RightGroup.Controls.Add(Me.RightInputD)
        Me.RightGroup.Controls.Add(Me.RightLabelD)
        Me.RightGroup.Controls.Add(Me.RightNoteLabel2)
        Me.RightGroup.Controls.Add(Me.RightInputE)
        Me.RightGroup.Controls.Add(Me.RightInputF)
        Me.RightGroup.Controls.Add(Me.RightLabelE)
        Me.RightGroup.Controls.Add(Me.RightLabelF)
        Me.RightGroup.Controls.Add(Me.RightInputG)
        Me.RightGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RightGroup.Location = New System.Drawing.Point(1092, 2)
        Me.RightGroup.Name = "RightGroup"
        Me.RightGroup.Size = New System.Drawing.Size(41, 464)
        Me.RightGroup.TabIndex = 259
        Me.RightGroup.TabStop = True
        Me.RightGroup.Text = "РИСУНОК"
        '
        'RightInputA
        '
        Me.RightInputA.Location = New System.Drawing.Point(448, 397)
        Me.RightInputA.Name = "RightInputA"
        Me.RightInputA.Size = New System.Drawing.Size(295, 42)
        Me.RightInputA.TabIndex = 260
        '
        'RightLabelA
        '
        Me.RightLabelA.AutoSize = False
        Me.RightLabelA.Location = New System.Drawing.Point(259, 373)
        Me.RightLabelA.Name = "RightLabelA"
        Me.RightLabelA.Size = New System.Drawing.Size(81, 24)
        Me.RightLabelA.TabIndex = 173
        Me.RightLabelA.Text = "Label1"
        Me.RightLabelA.UseWaitCursor = False
        '
        'RightNoteLabel
        '
        Me.RightNoteLabel.AutoSize = False
        Me.RightNoteLabel.Location = New System.Drawing.Point(17, 447)
        Me.RightNoteLabel.Name = "RightNoteLabel"
        Me.RightNoteLabel.Size = New System.Drawing.Size(405, 24)
        Me.RightNoteLabel.TabIndex = 259
        Me.RightNoteLabel.Text = "L2- расстояние от опоры до оголовка стены"
        Me.RightNoteLabel.UseWaitCursor = False
        '
        'RightInputB
        '
        Me.RightInputB.Location = New System.Drawing.Point(448, 61)
        Me.RightInputB.Name = "RightInputB"
        Me.RightInputB.Size = New System.Drawing.Size(295, 42)
        Me.RightInputB.TabIndex = 258
        '
        'RightLabelB
        '
        Me.RightLabelB.AutoSize = False
        Me.RightLabelB.Location = New System.Drawing.Point(14, 829)
        Me.RightLabelB.Name = "RightLabelB"
        Me.RightLabelB.Size = New System.Drawing.Size(288, 24)
        Me.RightLabelB.TabIndex = 172
        Me.RightLabelB.Text = "B - ширина плиты оголовка"
        Me.RightLabelB.UseWaitCursor = False
        '
        'RightInputC
        '
        Me.RightInputC.Location = New System.Drawing.Point(448, 829)
        Me.RightInputC.Name = "RightInputC"
        Me.RightInputC.Size = New System.Drawing.Size(295, 42)
        Me.RightInputC.TabIndex = 39
        '
        'RightInputD
        '
        Me.RightInputD.Location = New System.Drawing.Point(448, 14)
        Me.RightInputD.Name = "RightInputD"
        Me.RightInputD.Size = New System.Drawing.Size(295, 42)
        Me.RightInputD.TabIndex = 73
        '
        'RightLabelD
        '
        Me.RightLabelD.AutoSize = False
        Me.RightLabelD.Location = New System.Drawing.Point(81, 67)
        Me.RightLabelD.Name = "RightLabelD"
        Me.RightLabelD.Size = New System.Drawing.Size(259, 24)
        Me.RightLabelD.TabIndex = 74
        Me.RightLabelD.Text = "Z1 - толщина оголовка"
        Me.RightLabelD.UseWaitCursor = False
        '
        'RightNoteLabel2
        '
        Me.RightNoteLabel2.AutoSize = False
        Me.RightNoteLabel2.Location = New System.Drawing.Point(17, 874)
        Me.RightNoteLabel2.Name = "RightNoteLabel2"
        Me.RightNoteLabel2.Size = New System.Drawing.Size(405, 24)
        Me.RightNoteLabel2.TabIndex = 37
        Me.RightNoteLabel2.Text = "L2- расстояние от опоры до оголовка стены"
        Me.RightNoteLabel2.UseWaitCursor = False
        '
        'RightInputE
        '
        Me.RightInputE.Location = New System.Drawing.Point(448, 258)
        Me.RightInputE.Name = "RightInputE"
        Me.RightInputE.Size = New System.Drawing.Size(295, 42)
        Me.RightInputE.TabIndex = 75
        '
        'RightInputF
        '
        Me.RightInputF.Location = New System.Drawing.Point(448, 461)
        Me.RightInputF.Name = "RightInputF"
        Me.RightInputF.Size = New System.Drawing.Size(295, 42)
        Me.RightInputF.TabIndex = 257
        '
        'RightLabelE
        '
        Me.RightLabelE.AutoSize = False
        Me.RightLabelE.Location = New System.Drawing.Point(81, 173)
        Me.RightLabelE.Name = "RightLabelE"
        Me.RightLabelE.Size = New System.Drawing.Size(259, 24)
        Me.RightLabelE.TabIndex = 76
        Me.RightLabelE.Text = "Z2 - толщина стены"
        Me.RightLabelE.UseWaitCursor = False
        '
        'RightLabelF
        '
        Me.RightLabelF.AutoSize = False
        Me.RightLabelF.Location = New System.Drawing.Point(14, 285)
        Me.RightLabelF.Name = "RightLabelF"
        Me.RightLabelF.Size = New System.Drawing.Size(288, 24)
        Me.RightLabelF.TabIndex = 256
        Me.RightLabelF.Text = "B - ширина плиты оголовка"
        Me.RightLabelF.UseWaitCursor = False
        '
        'RightInputG
        '
        Me.RightInputG.Location = New System.Drawing.Point(448, 295)
        Me.RightInputG.Name = "RightInputG"
        Me.RightInputG.Size = New System.Drawing.Size(295, 42)
        Me.RightInputG.TabIndex = 82
        '
        'LeftGroup
        '
        Me.LeftGroup.Controls.Add(Me.LeftLabelA)
        Me.LeftGroup.Controls.Add(Me.LeftLabelB)
        Me.LeftGroup.Controls.Add(Me.LeftInputA)
        Me.LeftGroup.Controls.Add(Me.LeftInputB)
        Me.LeftGroup.Controls.Add(Me.LeftLabelC)
        Me.LeftGroup.Controls.Add(Me.LeftLabelD)
        Me.LeftGroup.Controls.Add(Me.LeftInputC)
        Me.LeftGroup.Controls.Add(Me.LeftInputD)
        Me.LeftGroup.Controls.Add(Me.LeftLabelE)
        Me.LeftGroup.Controls.Add(Me.LeftLabelF)
        Me.LeftGroup.Controls.Add(Me.LeftInputE)
        Me.LeftGroup.Controls.Add(Me.LeftInputF)
        Me.LeftGroup.Controls.Add(Me.LeftLabelG)
        Me.LeftGroup.Controls.Add(Me.LeftLabelH)
        Me.LeftGroup.Controls.Add(Me.LeftInputG)
        Me.LeftGroup.Controls.Add(Me.LeftInputH)
        Me.LeftGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LeftGroup.Location = New System.Drawing.Point(2, 2)
        Me.LeftGroup.Name = "LeftGroup"
        Me.LeftGroup.Size = New System.Drawing.Size(429, 464)
        Me.LeftGroup.TabIndex = 258
        Me.LeftGroup.TabStop = True
        Me.LeftGroup.Text = "РИСУНОК"
        '
        'LeftLabelA
        '
        Me.LeftLabelA.AutoSize = False
        Me.LeftLabelA.Location = New System.Drawing.Point(404, 304)
        Me.LeftLabelA.Name = "LeftLabelA"
        Me.LeftLabelA.Size = New System.Drawing.Size(259, 24)
        Me.LeftLabelA.TabIndex = 79
        Me.LeftLabelA.Text = "Z2 - толщина стены"
        Me.LeftLabelA.UseWaitCursor = False
        '
        'LeftLabelB
        '
        Me.LeftLabelB.AutoSize = False
        Me.LeftLabelB.Location = New System.Drawing.Point(14, 302)
        Me.LeftLabelB.Name = "LeftLabelB"
        Me.LeftLabelB.Size = New System.Drawing.Size(172, 24)
        Me.LeftLabelB.TabIndex = 172
        Me.LeftLabelB.Text = "Опора - армопояс"
        Me.LeftLabelB.UseWaitCursor = False
        '
        'LeftInputA
        '
        Me.LeftInputA.Location = New System.Drawing.Point(448, 67)
        Me.LeftInputA.Name = "LeftInputA"
        Me.LeftInputA.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputA.TabIndex = 73
        '
        'LeftInputB
        '
        Me.LeftInputB.Location = New System.Drawing.Point(448, 1068)
        Me.LeftInputB.Name = "LeftInputB"
        Me.LeftInputB.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputB.TabIndex = 39
        '
        'LeftLabelC
        '
        Me.LeftLabelC.AutoSize = False
        Me.LeftLabelC.Location = New System.Drawing.Point(14, 70)
        Me.LeftLabelC.Name = "LeftLabelC"
        Me.LeftLabelC.Size = New System.Drawing.Size(259, 24)
        Me.LeftLabelC.TabIndex = 74
        Me.LeftLabelC.Text = "Z1 - толщина оголовка"
        Me.LeftLabelC.UseWaitCursor = False
        '
        'LeftLabelD
        '
        Me.LeftLabelD.AutoSize = False
        Me.LeftLabelD.Location = New System.Drawing.Point(14, 829)
        Me.LeftLabelD.Name = "LeftLabelD"
        Me.LeftLabelD.Size = New System.Drawing.Size(172, 24)
        Me.LeftLabelD.TabIndex = 37
        Me.LeftLabelD.Text = "Длина крышки"
        Me.LeftLabelD.UseWaitCursor = False
        '
        'LeftInputC
        '
        Me.LeftInputC.Location = New System.Drawing.Point(448, 54)
        Me.LeftInputC.Name = "LeftInputC"
        Me.LeftInputC.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputC.TabIndex = 75
        '
        'LeftInputD
        '
        Me.LeftInputD.Location = New System.Drawing.Point(448, 468)
        Me.LeftInputD.Name = "LeftInputD"
        Me.LeftInputD.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputD.TabIndex = 257
        '
        'LeftLabelE
        '
        Me.LeftLabelE.AutoSize = False
        Me.LeftLabelE.Location = New System.Drawing.Point(14, 304)
        Me.LeftLabelE.Name = "LeftLabelE"
        Me.LeftLabelE.Size = New System.Drawing.Size(259, 24)
        Me.LeftLabelE.TabIndex = 76
        Me.LeftLabelE.Text = "Размер кирпича в длину"
        Me.LeftLabelE.UseWaitCursor = False
        '
        'LeftLabelF
        '
        Me.LeftLabelF.AutoSize = False
        Me.LeftLabelF.Location = New System.Drawing.Point(14, 458)
        Me.LeftLabelF.Name = "LeftLabelF"
        Me.LeftLabelF.Size = New System.Drawing.Size(259, 24)
        Me.LeftLabelF.TabIndex = 256
        Me.LeftLabelF.Text = "Отступ от стенки до опоры"
        Me.LeftLabelF.UseWaitCursor = False
        '
        'LeftInputE
        '
        Me.LeftInputE.Location = New System.Drawing.Point(847, 42)
        Me.LeftInputE.Name = "LeftInputE"
        Me.LeftInputE.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputE.TabIndex = 43
        '
        'LeftInputF
        '
        Me.LeftInputF.Location = New System.Drawing.Point(448, 405)
        Me.LeftInputF.Name = "LeftInputF"
        Me.LeftInputF.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputF.TabIndex = 82
        '
        'LeftLabelG
        '
        Me.LeftLabelG.AutoSize = False
        Me.LeftLabelG.Location = New System.Drawing.Point(404, 69)
        Me.LeftLabelG.Name = "LeftLabelG"
        Me.LeftLabelG.Size = New System.Drawing.Size(259, 24)
        Me.LeftLabelG.TabIndex = 77
        Me.LeftLabelG.Text = "Z1 - толщина оголовка"
        Me.LeftLabelG.UseWaitCursor = False
        '
        'LeftLabelH
        '
        Me.LeftLabelH.AutoSize = False
        Me.LeftLabelH.Location = New System.Drawing.Point(404, 458)
        Me.LeftLabelH.Name = "LeftLabelH"
        Me.LeftLabelH.Size = New System.Drawing.Size(259, 24)
        Me.LeftLabelH.TabIndex = 81
        Me.LeftLabelH.Text = "Размер кирпича в ширину"
        Me.LeftLabelH.UseWaitCursor = False
        '
        'LeftInputG
        '
        Me.LeftInputG.Location = New System.Drawing.Point(847, 54)
        Me.LeftInputG.Name = "LeftInputG"
        Me.LeftInputG.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputG.TabIndex = 78
        '
        'LeftInputH
        '
        Me.LeftInputH.Location = New System.Drawing.Point(847, 405)
        Me.LeftInputH.Name = "LeftInputH"
        Me.LeftInputH.Size = New System.Drawing.Size(295, 42)
        Me.LeftInputH.TabIndex = 80
        '
        'SecondTab
        '
        Me.SecondTab.BackColor = System.Drawing.SystemColors.Control
        Me.SecondTab.Location = New System.Drawing.Point(15, 68)
        Me.SecondTab.Name = "SecondTab"
        Me.SecondTab.Padding = New System.Windows.Forms.Padding(2)
        Me.SecondTab.Size = New System.Drawing.Size(3272, 432)
        Me.SecondTab.TabIndex = 0
        Me.SecondTab.Text = "Фундамент"
        '
        'Form_AbutmentBody
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(348, 2101)
        Me.Controls.Add(Me.MainTabs)
        Me.Name = "Form_AbutmentBody"
        Me.Text = "Form_AbutmentBody"
        Me.MainTabs.ResumeLayout(True)
        Me.FirstTab.ResumeLayout(True)
        Me.RightGroup.ResumeLayout(True)
        Me.RightGroup.PerformLayout()
        Me.LeftGroup.ResumeLayout(True)
        Me.LeftGroup.PerformLayout()
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents MainTabs As TabControl
    Friend WithEvents FirstTab As TabPage
    Friend WithEvents RightGroup As GroupBox
    Friend WithEvents RightInputA As TextBox
    Friend WithEvents RightLabelA As Label
    Friend WithEvents RightNoteLabel As Label
    Friend WithEvents RightInputB As TextBox
    Friend WithEvents RightLabelB As Label
    Friend WithEvents RightInputC As TextBox
    Friend WithEvents RightInputD As TextBox
    Friend WithEvents RightLabelD As Label
    Friend WithEvents RightNoteLabel2 As Label
    Friend WithEvents RightInputE As TextBox
    Friend WithEvents RightInputF As TextBox
    Friend WithEvents RightLabelE As Label
    Friend WithEvents RightLabelF As Label
    Friend WithEvents RightInputG As TextBox
    Friend WithEvents LeftGroup As GroupBox
    Friend WithEvents LeftLabelA As Label
    Friend WithEvents LeftLabelB As Label
    Friend WithEvents LeftInputA As TextBox
    Friend WithEvents LeftInputB As TextBox
    Friend WithEvents LeftLabelC As Label
    Friend WithEvents LeftLabelD As Label
    Friend WithEvents LeftInputC As TextBox
    Friend WithEvents LeftInputD As TextBox
    Friend WithEvents LeftLabelE As Label
    Friend WithEvents LeftLabelF As Label
    Friend WithEvents LeftInputE As TextBox
    Friend WithEvents LeftInputF As TextBox
    Friend WithEvents LeftLabelG As Label
    Friend WithEvents LeftLabelH As Label
    Friend WithEvents LeftInputG As TextBox
    Friend WithEvents LeftInputH As TextBox
    Friend WithEvents SecondTab As TabPage
End Class
