<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_StartSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_StartSettings))
        Me.NoCountryButton = New Elegant.Ui.ToggleButton()
        Me.CountryButton1 = New Elegant.Ui.ToggleButton()
        Me.CountryButton16 = New Elegant.Ui.ToggleButton()
        Me.CountryButton0 = New Elegant.Ui.ToggleButton()
        Me.CountryButton18 = New Elegant.Ui.ToggleButton()
        Me.CountryButton19 = New Elegant.Ui.ToggleButton()
        Me.CountryButton15 = New Elegant.Ui.ToggleButton()
        Me.CountryButton21 = New Elegant.Ui.ToggleButton()
        Me.CountryButton3 = New Elegant.Ui.ToggleButton()
        Me.CountryButton2 = New Elegant.Ui.ToggleButton()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CountryButton20 = New Elegant.Ui.ToggleButton()
        Me.CountryButton17 = New Elegant.Ui.ToggleButton()
        Me.CountryButton24 = New Elegant.Ui.ToggleButton()
        Me.CountryButton23 = New Elegant.Ui.ToggleButton()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'NoCountryButton
        '
        Me.NoCountryButton.Id = "PushButton1"
        Me.NoCountryButton.Location = New System.Drawing.Point(1, 1)
        Me.NoCountryButton.Name = "RB_AllMM"
        Me.NoCountryButton.Pressed = False
        Me.NoCountryButton.RadioGroupName = "RadioButton31"
        Me.NoCountryButton.Size = New System.Drawing.Size(363, 293)
        Me.NoCountryButton.TabIndex = 1
        Me.NoCountryButton.Text = "1"
        '
        'CountryButton1
        '
        Me.CountryButton1.Id = "PushButton2"
        Me.CountryButton1.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton1.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton2.LargeImages"), System.Drawing.Image))})
        Me.CountryButton1.Location = New System.Drawing.Point(363, 1)
        Me.CountryButton1.Name = "RBUI_SupportCyr"
        Me.CountryButton1.RadioGroupName = "RadioButton31"
        Me.CountryButton1.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton1.TabIndex = 1
        Me.CountryButton1.Tag = "0"
        '
        'CountryButton16
        '
        Me.CountryButton16.Id = "PushButton16"
        Me.CountryButton16.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton16.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton16.LargeImages"), System.Drawing.Image))})
        Me.CountryButton16.Location = New System.Drawing.Point(1100, 293)
        Me.CountryButton16.Name = "RBUI_N_Chs_20319_01_2019"
        Me.CountryButton16.RadioGroupName = "RadioButton31"
        Me.CountryButton16.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton16.TabIndex = 0
        Me.CountryButton16.Tag = "-2"
        '
        'CountryButton0
        '
        Me.CountryButton0.Id = "PushButton14"
        Me.CountryButton0.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton0.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton14.LargeImages"), System.Drawing.Image))})
        Me.CountryButton0.Location = New System.Drawing.Point(1100, 1)
        Me.CountryButton0.Name = "RBUI_N_Bulg_20298_2000"
        Me.CountryButton0.RadioGroupName = "RadioButton31"
        Me.CountryButton0.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton0.TabIndex = 3
        Me.CountryButton0.Tag = "2"
        '
        'CountryButton18
        '
        Me.CountryButton18.Id = "PushButton4"
        Me.CountryButton18.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton18.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton4.LargeImages"), System.Drawing.Image))})
        Me.CountryButton18.Location = New System.Drawing.Point(1, 35)
        Me.CountryButton18.Name = "RBUI_Ru_Norms"
        Me.CountryButton18.RadioGroupName = "RadioButton31"
        Me.CountryButton18.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton18.TabIndex = 2
        Me.CountryButton18.Tag = "-1"
        '
        'CountryButton19
        '
        Me.CountryButton19.Id = "PushButton5"
        Me.CountryButton19.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton19.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton5.LargeImages"), System.Drawing.Image))})
        Me.CountryButton19.Location = New System.Drawing.Point(363, 35)
        Me.CountryButton19.Name = "RBUI_Kazahst"
        Me.CountryButton19.RadioGroupName = "RadioButton31"
        Me.CountryButton19.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton19.TabIndex = 15
        Me.CountryButton19.Tag = "7"
        '
        'CountryButton15
        '
        Me.CountryButton15.Id = "PushButton15"
        Me.CountryButton15.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton15.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton15.LargeImages"), System.Drawing.Image))})
        Me.CountryButton15.Location = New System.Drawing.Point(1, 293)
        Me.CountryButton15.Name = "RBUI_Bel"
        Me.CountryButton15.RadioGroupName = "RadioButton31"
        Me.CountryButton15.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton15.TabIndex = 16
        Me.CountryButton15.Tag = "15"
        '
        'CountryButton21
        '
        Me.CountryButton21.Id = "PushButton19"
        Me.CountryButton21.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton21.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton19.LargeImages"), System.Drawing.Image))})
        Me.CountryButton21.Location = New System.Drawing.Point(388, 35)
        Me.CountryButton21.Name = "RBUI_FranceEng"
        Me.CountryButton21.RadioGroupName = "RadioButton31"
        Me.CountryButton21.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton21.TabIndex = 17
        Me.CountryButton21.Tag = "17"
        '
        'CountryButton3
        '
        Me.CountryButton3.Id = "PushButton6"
        Me.CountryButton3.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton3.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton6.LargeImages"), System.Drawing.Image))})
        Me.CountryButton3.Location = New System.Drawing.Point(388, 1)
        Me.CountryButton3.Name = "RBUI_AzerBai"
        Me.CountryButton3.RadioGroupName = "RadioButton31"
        Me.CountryButton3.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton3.TabIndex = 18
        Me.CountryButton3.Tag = "12"
        '
        'CountryButton2
        '
        Me.CountryButton2.Id = "PushButton20"
        Me.CountryButton2.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton2.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton20.LargeImages"), System.Drawing.Image))})
        Me.CountryButton2.Location = New System.Drawing.Point(363, 293)
        Me.CountryButton2.Name = "RBUI_GermanyEng"
        Me.CountryButton2.RadioGroupName = "RadioButton31"
        Me.CountryButton2.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton2.TabIndex = 19
        Me.CountryButton2.Tag = "-2"
        '
        'ButtonPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 1531)
        Me.ButtonPanel.Name = "Panel15"
        Me.ButtonPanel.Size = New System.Drawing.Size(828, 76)
        Me.ButtonPanel.TabIndex = 259
        Me.ButtonPanel.Text = "Panel15"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "PushButton161"
        Me.CancelButton.Location = New System.Drawing.Point(440, 15)
        Me.CancelButton.Name = "Button_RealBackUI"
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "Отменить определение"
        '
        'OkButton
        '
        Me.OkButton.Id = "PushButton17"
        Me.OkButton.Location = New System.Drawing.Point(445, 15)
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(293, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "Начать работу"
        '
        'CountryButton20
        '
        Me.CountryButton20.Id = "PushButton7"
        Me.CountryButton20.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton20.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton7.LargeImages"), System.Drawing.Image))})
        Me.CountryButton20.Location = New System.Drawing.Point(1100, 35)
        Me.CountryButton20.Name = "RBUI_Spain"
        Me.CountryButton20.RadioGroupName = "RadioButton31"
        Me.CountryButton20.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton20.TabIndex = 260
        Me.CountryButton20.Tag = "17"
        '
        'CountryButton17
        '
        Me.CountryButton17.Id = "PushButton18"
        Me.CountryButton17.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton17.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton18.LargeImages"), System.Drawing.Image))})
        Me.CountryButton17.Location = New System.Drawing.Point(388, 293)
        Me.CountryButton17.Name = "RBUI_UK"
        Me.CountryButton17.RadioGroupName = "RadioButton31"
        Me.CountryButton17.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton17.TabIndex = 173
        Me.CountryButton17.Tag = "-2"
        '
        'CountryButton24
        '
        Me.CountryButton24.Id = "PushButton23"
        Me.CountryButton24.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton24.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton23.LargeImages"), System.Drawing.Image))})
        Me.CountryButton24.Location = New System.Drawing.Point(363, 1519)
        Me.CountryButton24.Name = "BTN_StartFromDefault"
        Me.CountryButton24.RadioGroupName = "RadioButton31"
        Me.CountryButton24.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton24.TabIndex = 54
        Me.CountryButton24.Tag = "Определение вручную"
        '
        'CountryButton23
        '
        Me.CountryButton23.Id = "PushButton22"
        Me.CountryButton23.InformativenessMinimumLevel = "Ribbon"
        Me.CountryButton23.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("PushButton22.LargeImages"), System.Drawing.Image))})
        Me.CountryButton23.Location = New System.Drawing.Point(1, 1519)
        Me.CountryButton23.Name = "RBUI_Ukr"
        Me.CountryButton23.RadioGroupName = "RadioButton31"
        Me.CountryButton23.Size = New System.Drawing.Size(363, 293)
        Me.CountryButton23.TabIndex = 262
        Me.CountryButton23.Tag = "Current"
        '
        'FRM_StartSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(828, 873)
        Me.Controls.Add(Me.CountryButton24)
        Me.Controls.Add(Me.CountryButton23)
        Me.Controls.Add(Me.CountryButton17)
        Me.Controls.Add(Me.CountryButton20)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.CountryButton2)
        Me.Controls.Add(Me.CountryButton3)
        Me.Controls.Add(Me.CountryButton21)
        Me.Controls.Add(Me.CountryButton15)
        Me.Controls.Add(Me.CountryButton19)
        Me.Controls.Add(Me.CountryButton18)
        Me.Controls.Add(Me.CountryButton0)
        Me.Controls.Add(Me.CountryButton16)
        Me.Controls.Add(Me.CountryButton1)
        Me.Controls.Add(Me.NoCountryButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_StartSettings"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Выбор страны"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NoCountryButton As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton1 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton16 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton0 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton18 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton19 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton15 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton21 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton3 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton2 As Elegant.Ui.ToggleButton
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents CountryButton20 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton17 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton24 As Elegant.Ui.ToggleButton
    Friend WithEvents CountryButton23 As Elegant.Ui.ToggleButton
End Class
