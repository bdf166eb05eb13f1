<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SteelBeam_Mat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_SteelBeam_Mat))
Me.PreviewPicture = New System.Windows.Forms.PictureBox()
Me.ButtonPanel = New System.Windows.Forms.Panel()
Me.OptionButton75 = New System.Windows.Forms.Button()
Me.OptionButton74 = New System.Windows.Forms.Button()
Me.OptionButton73 = New System.Windows.Forms.Button()
Me.OptionButton72 = New System.Windows.Forms.Button()
Me.OptionButton71 = New System.Windows.Forms.Button()
Me.OptionButton70 = New System.Windows.Forms.Button()
Me.OptionButton69 = New System.Windows.Forms.Button()
Me.OptionButton68 = New System.Windows.Forms.Button()
Me.OptionButton67 = New System.Windows.Forms.Button()
Me.OptionButton42 = New System.Windows.Forms.Button()
Me.OptionButton66 = New System.Windows.Forms.Button()
Me.OptionButton14 = New System.Windows.Forms.Button()
Me.OptionButton28 = New System.Windows.Forms.Button()
Me.OptionButton27 = New System.Windows.Forms.Button()
Me.OptionButton26 = New System.Windows.Forms.Button()
Me.OptionButton25 = New System.Windows.Forms.Button()
Me.OptionButton24 = New System.Windows.Forms.Button()
Me.OptionButton23 = New System.Windows.Forms.Button()
Me.OptionButton22 = New System.Windows.Forms.Button()
Me.OptionButton21 = New System.Windows.Forms.Button()
Me.OptionButton20 = New System.Windows.Forms.Button()
Me.OptionButton19 = New System.Windows.Forms.Button()
Me.OptionButton18 = New System.Windows.Forms.Button()
Me.OptionButton17 = New System.Windows.Forms.Button()
Me.OptionButton16 = New System.Windows.Forms.Button()
Me.OptionButton15 = New System.Windows.Forms.Button()
Me.OptionButton2 = New System.Windows.Forms.Button()
Me.OptionButton3 = New System.Windows.Forms.Button()
Me.OptionButton0 = New System.Windows.Forms.Button()
Me.OptionButton1 = New System.Windows.Forms.Button()
Me.TitleLabel = New System.Windows.Forms.Label()
CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).BeginInit()
Me.ButtonPanel.SuspendLayout()
Me.SuspendLayout()
'
'pic
'
Me.PreviewPicture.Dock = System.Windows.Forms.DockStyle.Top
Me.PreviewPicture.Image = CType(resources.GetObject("pic.Image"), System.Drawing.Image)
Me.PreviewPicture.Location = New System.Drawing.Point(1, 1)
Me.PreviewPicture.Name = "pic"
Me.PreviewPicture.Size = New System.Drawing.Size(841, 400)
Me.PreviewPicture.TabIndex = 1
Me.PreviewPicture.TabStop = True
'
'Panel2
'
Me.ButtonPanel.Controls.Add(Me.OptionButton75)
Me.ButtonPanel.Controls.Add(Me.OptionButton74)
Me.ButtonPanel.Controls.Add(Me.OptionButton73)
Me.ButtonPanel.Controls.Add(Me.OptionButton72)
Me.ButtonPanel.Controls.Add(Me.OptionButton71)
Me.ButtonPanel.Controls.Add(Me.OptionButton70)
Me.ButtonPanel.Controls.Add(Me.OptionButton69)
Me.ButtonPanel.Controls.Add(Me.OptionButton68)
Me.ButtonPanel.Controls.Add(Me.OptionButton67)
Me.ButtonPanel.Controls.Add(Me.OptionButton42)
Me.ButtonPanel.Controls.Add(Me.OptionButton66)
Me.ButtonPanel.Controls.Add(Me.OptionButton14)
Me.ButtonPanel.Controls.Add(Me.OptionButton28)
Me.ButtonPanel.Controls.Add(Me.OptionButton27)
Me.ButtonPanel.Controls.Add(Me.OptionButton26)
Me.ButtonPanel.Controls.Add(Me.OptionButton25)
Me.ButtonPanel.Controls.Add(Me.OptionButton24)
Me.ButtonPanel.Controls.Add(Me.OptionButton23)
Me.ButtonPanel.Controls.Add(Me.OptionButton22)
Me.ButtonPanel.Controls.Add(Me.OptionButton21)
Me.ButtonPanel.Controls.Add(Me.OptionButton20)
Me.ButtonPanel.Controls.Add(Me.OptionButton19)
Me.ButtonPanel.Controls.Add(Me.OptionButton18)
Me.ButtonPanel.Controls.Add(Me.OptionButton17)
Me.ButtonPanel.Controls.Add(Me.OptionButton16)
Me.ButtonPanel.Controls.Add(Me.OptionButton15)
Me.ButtonPanel.Controls.Add(Me.OptionButton2)
Me.ButtonPanel.Controls.Add(Me.OptionButton3)
Me.ButtonPanel.Controls.Add(Me.OptionButton0)
Me.ButtonPanel.Controls.Add(Me.OptionButton1)
Me.ButtonPanel.Location = New System.Drawing.Point(2152, 1099)
Me.ButtonPanel.Name = "Panel2"
Me.ButtonPanel.Size = New System.Drawing.Size(586, 1364)
Me.ButtonPanel.TabIndex = 0
'
'Button17
'
Me.OptionButton75.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton75.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton75.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton75.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton75.ForeColor = System.Drawing.Color.White
Me.OptionButton75.Location = New System.Drawing.Point(1, 2153)
Me.OptionButton75.Name = "Button17"
Me.OptionButton75.Size = New System.Drawing.Size(586, 39)
Me.OptionButton75.TabIndex = 75
Me.OptionButton75.Tag = "MAT"
Me.OptionButton75.Text = "( N/mm² )"
Me.OptionButton75.UseVisualStyleBackColor = True
'
'Button16
'
Me.OptionButton74.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton74.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton74.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton74.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton74.ForeColor = System.Drawing.Color.White
Me.OptionButton74.Location = New System.Drawing.Point(1, 2154)
Me.OptionButton74.Name = "Button16"
Me.OptionButton74.Size = New System.Drawing.Size(586, 67)
Me.OptionButton74.TabIndex = 74
Me.OptionButton74.Tag = "MAT"
Me.OptionButton74.Text = "(N)"
Me.OptionButton74.UseVisualStyleBackColor = True
'
'Button7
'
Me.OptionButton73.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton73.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton73.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton73.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton73.ForeColor = System.Drawing.Color.White
Me.OptionButton73.Location = New System.Drawing.Point(1, 368)
Me.OptionButton73.Name = "Button7"
Me.OptionButton73.Size = New System.Drawing.Size(586, 67)
Me.OptionButton73.TabIndex = 73
Me.OptionButton73.Tag = "MAT"
Me.OptionButton73.Text = "(N)"
Me.OptionButton73.UseVisualStyleBackColor = True
'
'Button22
'
Me.OptionButton72.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton72.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton72.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton72.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton72.ForeColor = System.Drawing.Color.White
Me.OptionButton72.Location = New System.Drawing.Point(1, 1595)
Me.OptionButton72.Name = "Button22"
Me.OptionButton72.Size = New System.Drawing.Size(586, 42)
Me.OptionButton72.TabIndex = 72
Me.OptionButton72.Tag = "FORMAT"
Me.OptionButton72.Text = "سیگما تنش مجاز"
Me.OptionButton72.UseVisualStyleBackColor = True
'
'Button21
'
Me.OptionButton71.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton71.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton71.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton71.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton71.ForeColor = System.Drawing.Color.White
Me.OptionButton71.Location = New System.Drawing.Point(1, 2155)
Me.OptionButton71.Name = "Button21"
Me.OptionButton71.Size = New System.Drawing.Size(586, 42)
Me.OptionButton71.TabIndex = 71
Me.OptionButton71.Tag = "TXT"
Me.OptionButton71.Text = "Fable"
Me.OptionButton71.UseVisualStyleBackColor = True
'
'Button20
'
Me.OptionButton70.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton70.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton70.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton70.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton70.ForeColor = System.Drawing.Color.White
Me.OptionButton70.Location = New System.Drawing.Point(1, 1094)
Me.OptionButton70.Name = "Button20"
Me.OptionButton70.Size = New System.Drawing.Size(586, 42)
Me.OptionButton70.TabIndex = 70
Me.OptionButton70.Tag = "TITLE"
Me.OptionButton70.Text = "ON ZONE"
Me.OptionButton70.UseVisualStyleBackColor = True
'
'Button19
'
Me.OptionButton69.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton69.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton69.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton69.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton69.ForeColor = System.Drawing.Color.White
Me.OptionButton69.Location = New System.Drawing.Point(1, 2156)
Me.OptionButton69.Name = "Button19"
Me.OptionButton69.Size = New System.Drawing.Size(586, 67)
Me.OptionButton69.TabIndex = 69
Me.OptionButton69.Tag = "MAT"
Me.OptionButton69.Text = "A (mm²)"
Me.OptionButton69.UseVisualStyleBackColor = True
'
'Button6
'
Me.OptionButton68.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton68.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton68.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton68.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton68.ForeColor = System.Drawing.Color.White
Me.OptionButton68.Location = New System.Drawing.Point(1, 2157)
Me.OptionButton68.Name = "Button6"
Me.OptionButton68.Size = New System.Drawing.Size(586, 42)
Me.OptionButton68.TabIndex = 68
Me.OptionButton68.Tag = "MAT"
Me.OptionButton68.Text = "(N)"
Me.OptionButton68.UseVisualStyleBackColor = True
'
'Button5
'
Me.OptionButton67.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton67.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton67.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton67.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton67.ForeColor = System.Drawing.Color.White
Me.OptionButton67.Location = New System.Drawing.Point(1, 866)
Me.OptionButton67.Name = "Button5"
Me.OptionButton67.Size = New System.Drawing.Size(586, 42)
Me.OptionButton67.TabIndex = 67
Me.OptionButton67.Tag = "TXT"
Me.OptionButton67.Text = "ANTI BRASING PLANE"
Me.OptionButton67.UseVisualStyleBackColor = True
'
'Button14
'
Me.OptionButton42.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton42.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton42.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton42.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton42.ForeColor = System.Drawing.Color.White
Me.OptionButton42.Location = New System.Drawing.Point(1, 2158)
Me.OptionButton42.Name = "Button14"
Me.OptionButton42.Size = New System.Drawing.Size(586, 42)
Me.OptionButton42.TabIndex = 42
Me.OptionButton42.Tag = "MAT"
Me.OptionButton42.Text = "GJ[Nmm_"
Me.OptionButton42.UseVisualStyleBackColor = True
'
'Button4
'
Me.OptionButton66.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton66.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton66.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton66.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton66.ForeColor = System.Drawing.Color.White
Me.OptionButton66.Location = New System.Drawing.Point(1, 2092)
Me.OptionButton66.Name = "Button4"
Me.OptionButton66.Size = New System.Drawing.Size(586, 42)
Me.OptionButton66.TabIndex = 66
Me.OptionButton66.Tag = "MAT"
Me.OptionButton66.Text = "(N)"
Me.OptionButton66.UseVisualStyleBackColor = True
'
'Button12
'
Me.OptionButton14.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton14.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton14.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton14.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton14.ForeColor = System.Drawing.Color.White
Me.OptionButton14.Location = New System.Drawing.Point(1, 2159)
Me.OptionButton14.Name = "Button12"
Me.OptionButton14.Size = New System.Drawing.Size(586, 42)
Me.OptionButton14.TabIndex = 14
Me.OptionButton14.Tag = "MAT"
Me.OptionButton14.Text = "(cm_)"
Me.OptionButton14.UseVisualStyleBackColor = True
'
'Button11
'
Me.OptionButton28.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton28.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton28.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton28.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton28.ForeColor = System.Drawing.Color.White
Me.OptionButton28.Location = New System.Drawing.Point(1, 1074)
Me.OptionButton28.Name = "Button11"
Me.OptionButton28.Size = New System.Drawing.Size(586, 42)
Me.OptionButton28.TabIndex = 28
Me.OptionButton28.Tag = "MAT"
Me.OptionButton28.Text = "cm]"
Me.OptionButton28.UseVisualStyleBackColor = True
'
'Button10
'
Me.OptionButton27.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton27.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton27.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton27.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton27.ForeColor = System.Drawing.Color.White
Me.OptionButton27.Location = New System.Drawing.Point(1, 2091)
Me.OptionButton27.Name = "Button10"
Me.OptionButton27.Size = New System.Drawing.Size(586, 42)
Me.OptionButton27.TabIndex = 27
Me.OptionButton27.Tag = "TXT"
Me.OptionButton27.Text = "SHEAR AREA"
Me.OptionButton27.UseVisualStyleBackColor = True
'
'Button24
'
Me.OptionButton26.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton26.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton26.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton26.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton26.ForeColor = System.Drawing.Color.White
Me.OptionButton26.Location = New System.Drawing.Point(1, 1552)
Me.OptionButton26.Name = "Button24"
Me.OptionButton26.Size = New System.Drawing.Size(586, 42)
Me.OptionButton26.TabIndex = 26
Me.OptionButton26.Tag = "MAT"
Me.OptionButton26.Text = "cm\"
Me.OptionButton26.UseVisualStyleBackColor = True
'
'Button29
'
Me.OptionButton25.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton25.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton25.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton25.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton25.ForeColor = System.Drawing.Color.White
Me.OptionButton25.Location = New System.Drawing.Point(1, 889)
Me.OptionButton25.Name = "Button29"
Me.OptionButton25.Size = New System.Drawing.Size(586, 42)
Me.OptionButton25.TabIndex = 25
Me.OptionButton25.Tag = "MAT"
Me.OptionButton25.Text = "rx (cm)"
Me.OptionButton25.UseVisualStyleBackColor = True
'
'Button30
'
Me.OptionButton24.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton24.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton24.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton24.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton24.ForeColor = System.Drawing.Color.White
Me.OptionButton24.Location = New System.Drawing.Point(1, 890)
Me.OptionButton24.Name = "Button30"
Me.OptionButton24.Size = New System.Drawing.Size(586, 42)
Me.OptionButton24.TabIndex = 24
Me.OptionButton24.Tag = "TXT"
Me.OptionButton24.Text = "Iy"
Me.OptionButton24.UseVisualStyleBackColor = True
'
'Button27
'
Me.OptionButton23.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton23.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton23.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton23.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton23.ForeColor = System.Drawing.Color.White
Me.OptionButton23.Location = New System.Drawing.Point(1, 320)
Me.OptionButton23.Name = "Button27"
Me.OptionButton23.Size = New System.Drawing.Size(586, 42)
Me.OptionButton23.TabIndex = 23
Me.OptionButton23.Tag = "MAT"
Me.OptionButton23.Text = "y(cm)"
Me.OptionButton23.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton23.UseVisualStyleBackColor = True
'
'Button26
'
Me.OptionButton22.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton22.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton22.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton22.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton22.ForeColor = System.Drawing.Color.White
Me.OptionButton22.Location = New System.Drawing.Point(1, 388)
Me.OptionButton22.Name = "Button26"
Me.OptionButton22.Size = New System.Drawing.Size(586, 42)
Me.OptionButton22.TabIndex = 22
Me.OptionButton22.Tag = "TXT"
Me.OptionButton22.Text = "(A¹)"
Me.OptionButton22.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton22.UseVisualStyleBackColor = True
'
'Button31
'
Me.OptionButton21.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton21.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton21.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton21.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton21.ForeColor = System.Drawing.Color.White
Me.OptionButton21.Location = New System.Drawing.Point(1, 464)
Me.OptionButton21.Name = "Button31"
Me.OptionButton21.Size = New System.Drawing.Size(586, 67)
Me.OptionButton21.TabIndex = 21
Me.OptionButton21.Tag = "FORMAT"
Me.OptionButton21.Text = "( cm_)"
Me.OptionButton21.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton21.UseVisualStyleBackColor = True
'
'Button18
'
Me.OptionButton20.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton20.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton20.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton20.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton20.ForeColor = System.Drawing.Color.White
Me.OptionButton20.Location = New System.Drawing.Point(1, 423)
Me.OptionButton20.Name = "Button18"
Me.OptionButton20.Size = New System.Drawing.Size(586, 42)
Me.OptionButton20.TabIndex = 20
Me.OptionButton20.Tag = "MAT"
Me.OptionButton20.Text = "WEB THICNESS"
Me.OptionButton20.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton20.UseVisualStyleBackColor = True
'
'Button15
'
Me.OptionButton19.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton19.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton19.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton19.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton19.ForeColor = System.Drawing.Color.White
Me.OptionButton19.Location = New System.Drawing.Point(1, 430)
Me.OptionButton19.Name = "Button15"
Me.OptionButton19.Size = New System.Drawing.Size(586, 42)
Me.OptionButton19.TabIndex = 19
Me.OptionButton19.Tag = "MAT"
Me.OptionButton19.Text = "(mm)"
Me.OptionButton19.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton19.UseVisualStyleBackColor = True
'
'Button13
'
Me.OptionButton18.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton18.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton18.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton18.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton18.ForeColor = System.Drawing.Color.White
Me.OptionButton18.Location = New System.Drawing.Point(1, 433)
Me.OptionButton18.Name = "Button13"
Me.OptionButton18.Size = New System.Drawing.Size(586, 42)
Me.OptionButton18.TabIndex = 18
Me.OptionButton18.Tag = "MAT"
Me.OptionButton18.Text = "J (mm)"
Me.OptionButton18.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton18.UseVisualStyleBackColor = True
'
'Button9
'
Me.OptionButton17.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton17.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton17.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton17.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton17.ForeColor = System.Drawing.Color.White
Me.OptionButton17.Location = New System.Drawing.Point(1, 287)
Me.OptionButton17.Name = "Button9"
Me.OptionButton17.Size = New System.Drawing.Size(586, 42)
Me.OptionButton17.TabIndex = 17
Me.OptionButton17.Tag = "TXT"
Me.OptionButton17.Text = "(cm²)"
Me.OptionButton17.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton17.UseVisualStyleBackColor = True
'
'Button8
'
Me.OptionButton16.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton16.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton16.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton16.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton16.ForeColor = System.Drawing.Color.White
Me.OptionButton16.Location = New System.Drawing.Point(1, 874)
Me.OptionButton16.Name = "Button8"
Me.OptionButton16.Size = New System.Drawing.Size(586, 42)
Me.OptionButton16.TabIndex = 16
Me.OptionButton16.Tag = "MAT"
Me.OptionButton16.Text = "MOD. ELASTICITE"
Me.OptionButton16.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton16.UseVisualStyleBackColor = True
'
'Button1
'
Me.OptionButton15.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton15.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton15.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton15.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton15.ForeColor = System.Drawing.Color.White
Me.OptionButton15.Location = New System.Drawing.Point(1, 297)
Me.OptionButton15.Name = "Button1"
Me.OptionButton15.Size = New System.Drawing.Size(586, 42)
Me.OptionButton15.TabIndex = 15
Me.OptionButton15.Tag = "FORMAT"
Me.OptionButton15.Text = "E"
Me.OptionButton15.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton15.UseVisualStyleBackColor = True
'
'Button3
'
Me.OptionButton2.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton2.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton2.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton2.ForeColor = System.Drawing.Color.White
Me.OptionButton2.Location = New System.Drawing.Point(1, 342)
Me.OptionButton2.Name = "Button3"
Me.OptionButton2.Size = New System.Drawing.Size(586, 42)
Me.OptionButton2.TabIndex = 2
Me.OptionButton2.Tag = "MAT"
Me.OptionButton2.Text = "(cm²)"
Me.OptionButton2.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton2.UseVisualStyleBackColor = True
'
'Button25
'
Me.OptionButton3.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton3.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton3.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton3.ForeColor = System.Drawing.Color.White
Me.OptionButton3.Location = New System.Drawing.Point(1, 39)
Me.OptionButton3.Name = "Button25"
Me.OptionButton3.Size = New System.Drawing.Size(586, 42)
Me.OptionButton3.TabIndex = 3
Me.OptionButton3.Tag = "TXT"
Me.OptionButton3.Text = "Profile Type"
Me.OptionButton3.TextAlign = System.Drawing.ContentAlignment.TopCenter
Me.OptionButton3.UseVisualStyleBackColor = True
'
'Button2
'
Me.OptionButton0.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton0.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton0.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton0.ForeColor = System.Drawing.Color.White
Me.OptionButton0.Location = New System.Drawing.Point(1, 67)
Me.OptionButton0.Name = "Button2"
Me.OptionButton0.Size = New System.Drawing.Size(586, 42)
Me.OptionButton0.TabIndex = 0
Me.OptionButton0.Tag = "SectionNo"
Me.OptionButton0.Text = "SECTION"
Me.OptionButton0.UseVisualStyleBackColor = True
'
'Button23
'
Me.OptionButton1.BackColor = System.Drawing.SystemColors.ActiveCaption
Me.OptionButton1.Dock = System.Windows.Forms.DockStyle.Top
Me.OptionButton1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.OptionButton1.Font = New System.Drawing.Font("B Mitra", 27.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.OptionButton1.ForeColor = System.Drawing.Color.White
Me.OptionButton1.Location = New System.Drawing.Point(1, 1)
Me.OptionButton1.Name = "Button23"
Me.OptionButton1.Size = New System.Drawing.Size(586, 67)
Me.OptionButton1.TabIndex = 1
Me.OptionButton1.Tag = "FORMAT"
Me.OptionButton1.Text = "STEEL BEAM"
Me.OptionButton1.UseVisualStyleBackColor = True
'
'Label1
'
Me.TitleLabel.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
Me.TitleLabel.Font = New System.Drawing.Font("B Mitra", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
Me.TitleLabel.Location = New System.Drawing.Point(2152, 20)
Me.TitleLabel.Name = "Label1"
Me.TitleLabel.Size = New System.Drawing.Size(586, 33)
Me.TitleLabel.TabIndex = 3
Me.TitleLabel.Text = "SW"
Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
'
'FRM_SteelBeam_Mat
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(4!, 11!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.ClientSize = New System.Drawing.Size(841, 2160)
Me.Controls.Add(Me.TitleLabel)
Me.Controls.Add(Me.ButtonPanel)
Me.Controls.Add(Me.PreviewPicture)
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
Me.MaximizeBox = True
Me.MinimizeBox = True
Me.Name = "FRM_SteelBeam_Mat"
Me.ShowIcon = True
Me.ShowInTaskbar = True
Me.Text = "Mat List"
CType(Me.PreviewPicture, System.ComponentModel.ISupportInitialize).EndInit()
Me.ButtonPanel.ResumeLayout(false)
Me.ResumeLayout(false)

End Sub
    Friend WithEvents PreviewPicture As PictureBox
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents OptionButton15 As Button
    Friend WithEvents OptionButton2 As Button
    Friend WithEvents OptionButton0 As Button
    Friend WithEvents OptionButton1 As Button
    Friend WithEvents OptionButton3 As Button
    Friend WithEvents OptionButton73 As Button
    Friend WithEvents OptionButton72 As Button
    Friend WithEvents OptionButton71 As Button
    Friend WithEvents OptionButton70 As Button
    Friend WithEvents OptionButton69 As Button
    Friend WithEvents OptionButton68 As Button
    Friend WithEvents OptionButton67 As Button
    Friend WithEvents OptionButton42 As Button
    Friend WithEvents OptionButton66 As Button
    Friend WithEvents OptionButton14 As Button
    Friend WithEvents OptionButton28 As Button
    Friend WithEvents OptionButton27 As Button
    Friend WithEvents OptionButton26 As Button
    Friend WithEvents OptionButton25 As Button
    Friend WithEvents OptionButton24 As Button
    Friend WithEvents OptionButton23 As Button
    Friend WithEvents OptionButton22 As Button
    Friend WithEvents OptionButton21 As Button
    Friend WithEvents OptionButton20 As Button
    Friend WithEvents OptionButton19 As Button
    Friend WithEvents OptionButton18 As Button
    Friend WithEvents OptionButton17 As Button
    Friend WithEvents OptionButton16 As Button
    Friend WithEvents OptionButton75 As Button
    Friend WithEvents OptionButton74 As Button
    Friend WithEvents TitleLabel As Label
End Class
