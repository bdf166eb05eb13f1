<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_MapLocateNew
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
        Me.MainGroupBox = New System.Windows.Forms.GroupBox()
        Me.EpsgButton = New Elegant.Ui.Button()
        Me.EpsgComboBox = New System.Windows.Forms.ComboBox()
        Me.EpsgLabel = New System.Windows.Forms.Label()
        Me.MapSourceComboBox = New System.Windows.Forms.ComboBox()
        Me.MapSourceLabel = New System.Windows.Forms.Label()
        Me.ApiKeyTextBox = New System.Windows.Forms.TextBox()
        Me.PaidApiGroupBox = New System.Windows.Forms.GroupBox()
        Me.MapHeightLabel = New System.Windows.Forms.Label()
        Me.MapHeightTextBox = New System.Windows.Forms.TextBox()
        Me.MapWidthLabel = New System.Windows.Forms.Label()
        Me.MapWidthTextBox = New System.Windows.Forms.TextBox()
        Me.UsePaidApiCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowOptionCheckBox = New System.Windows.Forms.CheckBox()
        Me.SetMapButton = New System.Windows.Forms.Button()
        Me.OffsetYLabel = New System.Windows.Forms.Label()
        Me.OffsetYTextBox = New System.Windows.Forms.TextBox()
        Me.OffsetXLabel = New System.Windows.Forms.Label()
        Me.OffsetXTextBox = New System.Windows.Forms.TextBox()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.ShowOptionLabel = New System.Windows.Forms.Label()
        Me.ZoomFactorTextBox = New System.Windows.Forms.TextBox()
        Me.MapTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.NormalRadioButton = New System.Windows.Forms.RadioButton()
        Me.TerrainRadioButton = New System.Windows.Forms.RadioButton()
        Me.SatelliteRadioButton = New System.Windows.Forms.RadioButton()
        Me.HybridRadioButton = New System.Windows.Forms.RadioButton()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.CoordinatesGroupBox = New System.Windows.Forms.GroupBox()
        Me.YCoordinateTextBox = New System.Windows.Forms.TextBox()
        Me.YCoordinateLabel = New System.Windows.Forms.Label()
        Me.XCoordinateTextBox = New System.Windows.Forms.TextBox()
        Me.XCoordinateLabel = New System.Windows.Forms.Label()
        Me.ExtraButton = New System.Windows.Forms.Button()
        Me.GenerateMapImageButton = New System.Windows.Forms.Button()
        Me.ProgressButton = New System.Windows.Forms.Button()
        Me.ThetaTextBox = New System.Windows.Forms.TextBox()
        Me.ThetaLabel = New System.Windows.Forms.Label()
        Me.ZoomTextBox = New System.Windows.Forms.TextBox()
        Me.ZoomLabel = New System.Windows.Forms.Label()
        Me.LatitudeTextBox = New System.Windows.Forms.TextBox()
        Me.LatitudeLabel = New System.Windows.Forms.Label()
        Me.LongitudeTextBox = New System.Windows.Forms.TextBox()
        Me.LongitudeLabel = New System.Windows.Forms.Label()
        Me.MapPictureBox = New System.Windows.Forms.PictureBox()
        Me.MainTabControl = New System.Windows.Forms.TabControl()
        Me.MapTabPage = New System.Windows.Forms.TabPage()
        Me.PixelLatitudeLabel = New System.Windows.Forms.Label()
        Me.PixelLongitudeLabel = New System.Windows.Forms.Label()
        Me.BrowserTabPage = New System.Windows.Forms.TabPage()
        Me.DrawLineButton = New System.Windows.Forms.Button()
        Me.LatitudeHintLabel = New System.Windows.Forms.Label()
        Me.LongitudeHintLabel = New System.Windows.Forms.Label()
        Me.MouseLongitudeLabel = New System.Windows.Forms.Label()
        Me.MouseLatitudeLabel = New System.Windows.Forms.Label()
        Me.AddressGroupBox = New System.Windows.Forms.GroupBox()
        Me.MapProviderComboBox = New System.Windows.Forms.ComboBox()
        Me.ProviderLabel = New System.Windows.Forms.Label()
        Me.CountryTextBox = New System.Windows.Forms.TextBox()
        Me.PassFreeToCoordButton = New System.Windows.Forms.Button()
        Me.ZipCodeLabel = New System.Windows.Forms.Label()
        Me.ZipCodeTextBox = New System.Windows.Forms.TextBox()
        Me.CountryLabel = New System.Windows.Forms.Label()
        Me.StateTextBox = New System.Windows.Forms.TextBox()
        Me.CityLabel = New System.Windows.Forms.Label()
        Me.CityTextBox = New System.Windows.Forms.TextBox()
        Me.StreetLabel = New System.Windows.Forms.Label()
        Me.StreetTextBox = New System.Windows.Forms.TextBox()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.GoogleMapControl = New GMap.NET.WindowsForms.GMapControl()
        Me.WebBrowserControl = New System.Windows.Forms.WebBrowser()
        Me.MainGroupBox.SuspendLayout()
        Me.PaidApiGroupBox.SuspendLayout()
        Me.MapTypeGroupBox.SuspendLayout()
        Me.CoordinatesGroupBox.SuspendLayout()
        CType(Me.MapPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTabControl.SuspendLayout()
        Me.MapTabPage.SuspendLayout()
        Me.BrowserTabPage.SuspendLayout()
        Me.AddressGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroupBox
        '
        Me.MainGroupBox.Controls.Add(Me.EpsgButton)
        Me.MainGroupBox.Controls.Add(Me.EpsgComboBox)
        Me.MainGroupBox.Controls.Add(Me.EpsgLabel)
        Me.MainGroupBox.Controls.Add(Me.MapSourceComboBox)
        Me.MainGroupBox.Controls.Add(Me.MapSourceLabel)
        Me.MainGroupBox.Controls.Add(Me.ApiKeyTextBox)
        Me.MainGroupBox.Controls.Add(Me.PaidApiGroupBox)
        Me.MainGroupBox.Controls.Add(Me.UsePaidApiCheckBox)
        Me.MainGroupBox.Controls.Add(Me.ShowOptionCheckBox)
        Me.MainGroupBox.Controls.Add(Me.SetMapButton)
        Me.MainGroupBox.Controls.Add(Me.OffsetYLabel)
        Me.MainGroupBox.Controls.Add(Me.OffsetYTextBox)
        Me.MainGroupBox.Controls.Add(Me.OffsetXLabel)
        Me.MainGroupBox.Controls.Add(Me.OffsetXTextBox)
        Me.MainGroupBox.Controls.Add(Me.RefreshButton)
        Me.MainGroupBox.Controls.Add(Me.ShowOptionLabel)
        Me.MainGroupBox.Controls.Add(Me.ZoomFactorTextBox)
        Me.MainGroupBox.Controls.Add(Me.MapTypeGroupBox)
        Me.MainGroupBox.Controls.Add(Me.ApplyButton)
        Me.MainGroupBox.Controls.Add(Me.CoordinatesGroupBox)
        Me.MainGroupBox.Controls.Add(Me.ExtraButton)
        Me.MainGroupBox.Controls.Add(Me.GenerateMapImageButton)
        Me.MainGroupBox.Controls.Add(Me.ProgressButton)
        Me.MainGroupBox.Controls.Add(Me.ThetaTextBox)
        Me.MainGroupBox.Controls.Add(Me.ThetaLabel)
        Me.MainGroupBox.Controls.Add(Me.ZoomTextBox)
        Me.MainGroupBox.Controls.Add(Me.ZoomLabel)
        Me.MainGroupBox.Controls.Add(Me.LatitudeTextBox)
        Me.MainGroupBox.Controls.Add(Me.LatitudeLabel)
        Me.MainGroupBox.Controls.Add(Me.LongitudeTextBox)
        Me.MainGroupBox.Controls.Add(Me.LongitudeLabel)
        Me.MainGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.MainGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.MainGroupBox.Name = "MainGroupBox"
        Me.MainGroupBox.Size = New System.Drawing.Size(1525, 3524)
        Me.MainGroupBox.TabIndex = 0
        Me.MainGroupBox.TabStop = False
        Me.MainGroupBox.Text = "Coordinates Settings"
        '
        'EpsgButton
        '
        Me.EpsgButton.Id = "myButton"
        Me.EpsgButton.Location = New System.Drawing.Point(1520, 1590)
        Me.EpsgButton.Name = "EpsgButton"
        Me.EpsgButton.Size = New System.Drawing.Size(43, 67)
        Me.EpsgButton.TabIndex = 80
        Me.EpsgButton.Text = "Search"
        '
        'EpsgComboBox
        '
        Me.EpsgComboBox.FormattingEnabled = True
        Me.EpsgComboBox.Location = New System.Drawing.Point(321, 3525)
        Me.EpsgComboBox.Name = "EpsgComboBox"
        Me.EpsgComboBox.Size = New System.Drawing.Size(461, 67)
        Me.EpsgComboBox.TabIndex = 79
        '
        'EpsgLabel
        '
        Me.EpsgLabel.Location = New System.Drawing.Point(23, 3526)
        Me.EpsgLabel.Name = "EpsgLabel"
        Me.EpsgLabel.Size = New System.Drawing.Size(263, 24)
        Me.EpsgLabel.TabIndex = 78
        Me.EpsgLabel.Text = "EPSG Coord Code"
        Me.EpsgLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MapSourceComboBox
        '
        Me.MapSourceComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.MapSourceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapSourceComboBox.FormattingEnabled = True
        Me.MapSourceComboBox.Items.AddRange(New Object() {"Internal", "Browser", "PictureBox"})
        Me.MapSourceComboBox.Location = New System.Drawing.Point(3, 27)
        Me.MapSourceComboBox.Name = "MapSourceComboBox"
        Me.MapSourceComboBox.Size = New System.Drawing.Size(1524, 67)
        Me.MapSourceComboBox.TabIndex = 43
        '
        'MapSourceLabel
        '
        Me.MapSourceLabel.Location = New System.Drawing.Point(290, 3527)
        Me.MapSourceLabel.Name = "MapSourceLabel"
        Me.MapSourceLabel.Size = New System.Drawing.Size(379, 24)
        Me.MapSourceLabel.TabIndex = 70
        Me.MapSourceLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ApiKeyTextBox
        '
        Me.ApiKeyTextBox.Enabled = False
        Me.ApiKeyTextBox.Location = New System.Drawing.Point(20, 1543)
        Me.ApiKeyTextBox.Name = "ApiKeyTextBox"
        Me.ApiKeyTextBox.Size = New System.Drawing.Size(399, 42)
        Me.ApiKeyTextBox.TabIndex = 75
        '
        'PaidApiGroupBox
        '
        Me.PaidApiGroupBox.Controls.Add(Me.MapHeightLabel)
        Me.PaidApiGroupBox.Controls.Add(Me.MapHeightTextBox)
        Me.PaidApiGroupBox.Controls.Add(Me.MapWidthLabel)
        Me.PaidApiGroupBox.Controls.Add(Me.MapWidthTextBox)
        Me.PaidApiGroupBox.Enabled = False
        Me.PaidApiGroupBox.Location = New System.Drawing.Point(20, 1601)
        Me.PaidApiGroupBox.Name = "PaidApiGroupBox"
        Me.PaidApiGroupBox.Size = New System.Drawing.Size(399, 312)
        Me.PaidApiGroupBox.TabIndex = 74
        Me.PaidApiGroupBox.TabStop = False
        Me.PaidApiGroupBox.Text = "Static Image Properties"
        '
        'MapHeightLabel
        '
        Me.MapHeightLabel.Location = New System.Drawing.Point(24, 260)
        Me.MapHeightLabel.Name = "MapHeightLabel"
        Me.MapHeightLabel.Size = New System.Drawing.Size(294, 24)
        Me.MapHeightLabel.TabIndex = 74
        Me.MapHeightLabel.Text = "Height [0-640]"
        Me.MapHeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MapHeightTextBox
        '
        Me.MapHeightTextBox.Location = New System.Drawing.Point(379, 172)
        Me.MapHeightTextBox.Name = "MapHeightTextBox"
        Me.MapHeightTextBox.Size = New System.Drawing.Size(897, 42)
        Me.MapHeightTextBox.TabIndex = 73
        Me.MapHeightTextBox.Text = "640"
        '
        'MapWidthLabel
        '
        Me.MapWidthLabel.Location = New System.Drawing.Point(76, 66)
        Me.MapWidthLabel.Name = "MapWidthLabel"
        Me.MapWidthLabel.Size = New System.Drawing.Size(172, 24)
        Me.MapWidthLabel.TabIndex = 72
        Me.MapWidthLabel.Text = "Width [0-640]"
        Me.MapWidthLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MapWidthTextBox
        '
        Me.MapWidthTextBox.Location = New System.Drawing.Point(379, 27)
        Me.MapWidthTextBox.Name = "MapWidthTextBox"
        Me.MapWidthTextBox.Size = New System.Drawing.Size(897, 42)
        Me.MapWidthTextBox.TabIndex = 71
        Me.MapWidthTextBox.Text = "640"
        '
        'UsePaidApiCheckBox
        '
        Me.UsePaidApiCheckBox.AutoSize = True
        Me.UsePaidApiCheckBox.Location = New System.Drawing.Point(25, 890)
        Me.UsePaidApiCheckBox.Name = "UsePaidApiCheckBox"
        Me.UsePaidApiCheckBox.Size = New System.Drawing.Size(302, 28)
        Me.UsePaidApiCheckBox.TabIndex = 73
        Me.UsePaidApiCheckBox.Text = "My Google Developer API Key"
        Me.UsePaidApiCheckBox.UseVisualStyleBackColor = True
        '
        'ShowOptionCheckBox
        '
        Me.ShowOptionCheckBox.AutoSize = True
        Me.ShowOptionCheckBox.Location = New System.Drawing.Point(23, 3310)
        Me.ShowOptionCheckBox.Name = "ShowOptionCheckBox"
        Me.ShowOptionCheckBox.Size = New System.Drawing.Size(468, 28)
        Me.ShowOptionCheckBox.TabIndex = 72
        Me.ShowOptionCheckBox.Text = "Center Address"
        Me.ShowOptionCheckBox.UseVisualStyleBackColor = True
        '
        'SetMapButton
        '
        Me.SetMapButton.Location = New System.Drawing.Point(20, 3324)
        Me.SetMapButton.Name = "SetMapButton"
        Me.SetMapButton.Size = New System.Drawing.Size(380, 69)
        Me.SetMapButton.TabIndex = 71
        Me.SetMapButton.Text = "Set"
        Me.SetMapButton.UseVisualStyleBackColor = True
        '
        'OffsetYLabel
        '
        Me.OffsetYLabel.Location = New System.Drawing.Point(20, 1692)
        Me.OffsetYLabel.Name = "OffsetYLabel"
        Me.OffsetYLabel.Size = New System.Drawing.Size(331, 24)
        Me.OffsetYLabel.TabIndex = 70
        Me.OffsetYLabel.Text = "Google Maps Api key"
        Me.OffsetYLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OffsetYTextBox
        '
        Me.OffsetYTextBox.Location = New System.Drawing.Point(410, 2815)
        Me.OffsetYTextBox.Name = "OffsetYTextBox"
        Me.OffsetYTextBox.Size = New System.Drawing.Size(35, 42)
        Me.OffsetYTextBox.TabIndex = 69
        Me.OffsetYTextBox.Text = "-"
        '
        'OffsetXLabel
        '
        Me.OffsetXLabel.Location = New System.Drawing.Point(17, 2269)
        Me.OffsetXLabel.Name = "OffsetXLabel"
        Me.OffsetXLabel.Size = New System.Drawing.Size(379, 24)
        Me.OffsetXLabel.TabIndex = 68
        Me.OffsetXLabel.Text = "Center Y-Coord"
        Me.OffsetXLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OffsetXTextBox
        '
        Me.OffsetXTextBox.Location = New System.Drawing.Point(410, 1364)
        Me.OffsetXTextBox.Name = "OffsetXTextBox"
        Me.OffsetXTextBox.Size = New System.Drawing.Size(35, 42)
        Me.OffsetXTextBox.TabIndex = 67
        Me.OffsetXTextBox.Text = "-"
        '
        'RefreshButton
        '
        Me.RefreshButton.Location = New System.Drawing.Point(23, 3528)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(380, 69)
        Me.RefreshButton.TabIndex = 42
        Me.RefreshButton.Text = "Get MapImage"
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'ShowOptionLabel
        '
        Me.ShowOptionLabel.AutoSize = True
        Me.ShowOptionLabel.Location = New System.Drawing.Point(66, 3311)
        Me.ShowOptionLabel.Name = "ShowOptionLabel"
        Me.ShowOptionLabel.Size = New System.Drawing.Size(291, 24)
        Me.ShowOptionLabel.TabIndex = 66
        Me.ShowOptionLabel.Text = "Center On Address"
        '
        'ZoomFactorTextBox
        '
        Me.ZoomFactorTextBox.Location = New System.Drawing.Point(410, 340)
        Me.ZoomFactorTextBox.Name = "ZoomFactorTextBox"
        Me.ZoomFactorTextBox.Size = New System.Drawing.Size(35, 42)
        Me.ZoomFactorTextBox.TabIndex = 14
        Me.ZoomFactorTextBox.Text = "20"
        '
        'MapTypeGroupBox
        '
        Me.MapTypeGroupBox.Controls.Add(Me.NormalRadioButton)
        Me.MapTypeGroupBox.Controls.Add(Me.TerrainRadioButton)
        Me.MapTypeGroupBox.Controls.Add(Me.SatelliteRadioButton)
        Me.MapTypeGroupBox.Controls.Add(Me.HybridRadioButton)
        Me.MapTypeGroupBox.Location = New System.Drawing.Point(20, 441)
        Me.MapTypeGroupBox.Name = "MapTypeGroupBox"
        Me.MapTypeGroupBox.Size = New System.Drawing.Size(399, 312)
        Me.MapTypeGroupBox.TabIndex = 28
        Me.MapTypeGroupBox.TabStop = False
        Me.MapTypeGroupBox.Text = "MapType"
        '
        'NormalRadioButton
        '
        Me.NormalRadioButton.AutoSize = True
        Me.NormalRadioButton.Checked = True
        Me.NormalRadioButton.Location = New System.Drawing.Point(20, 14)
        Me.NormalRadioButton.Name = "NormalRadioButton"
        Me.NormalRadioButton.Size = New System.Drawing.Size(321, 28)
        Me.NormalRadioButton.TabIndex = 24
        Me.NormalRadioButton.TabStop = True
        Me.NormalRadioButton.Text = "No Map"
        Me.NormalRadioButton.UseVisualStyleBackColor = True
        '
        'TerrainRadioButton
        '
        Me.TerrainRadioButton.AutoSize = True
        Me.TerrainRadioButton.Location = New System.Drawing.Point(289, 39)
        Me.TerrainRadioButton.Name = "TerrainRadioButton"
        Me.TerrainRadioButton.Size = New System.Drawing.Size(301, 28)
        Me.TerrainRadioButton.TabIndex = 27
        Me.TerrainRadioButton.Text = "Terrain"
        Me.TerrainRadioButton.UseVisualStyleBackColor = True
        '
        'SatelliteRadioButton
        '
        Me.SatelliteRadioButton.AutoSize = True
        Me.SatelliteRadioButton.Location = New System.Drawing.Point(20, 39)
        Me.SatelliteRadioButton.Name = "SatelliteRadioButton"
        Me.SatelliteRadioButton.Size = New System.Drawing.Size(290, 28)
        Me.SatelliteRadioButton.TabIndex = 25
        Me.SatelliteRadioButton.Text = "Satellite"
        Me.SatelliteRadioButton.UseVisualStyleBackColor = True
        '
        'HybridRadioButton
        '
        Me.HybridRadioButton.AutoSize = True
        Me.HybridRadioButton.Location = New System.Drawing.Point(35, 14)
        Me.HybridRadioButton.Name = "HybridRadioButton"
        Me.HybridRadioButton.Size = New System.Drawing.Size(304, 28)
        Me.HybridRadioButton.TabIndex = 26
        Me.HybridRadioButton.Text = "Physical"
        Me.HybridRadioButton.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(20, 452)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(399, 69)
        Me.ApplyButton.TabIndex = 23
        Me.ApplyButton.Text = "Generate Start URL"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CoordinatesGroupBox
        '
        Me.CoordinatesGroupBox.Controls.Add(Me.YCoordinateTextBox)
        Me.CoordinatesGroupBox.Controls.Add(Me.YCoordinateLabel)
        Me.CoordinatesGroupBox.Controls.Add(Me.XCoordinateTextBox)
        Me.CoordinatesGroupBox.Controls.Add(Me.XCoordinateLabel)
        Me.CoordinatesGroupBox.Location = New System.Drawing.Point(23, 789)
        Me.CoordinatesGroupBox.Name = "CoordinatesGroupBox"
        Me.CoordinatesGroupBox.Size = New System.Drawing.Size(399, 448)
        Me.CoordinatesGroupBox.TabIndex = 22
        Me.CoordinatesGroupBox.TabStop = False
        Me.CoordinatesGroupBox.Text = "Rotation Axis for Zoom"
        '
        'YCoordinateTextBox
        '
        Me.YCoordinateTextBox.Location = New System.Drawing.Point(331, 261)
        Me.YCoordinateTextBox.Name = "YCoordinateTextBox"
        Me.YCoordinateTextBox.Size = New System.Drawing.Size(35, 42)
        Me.YCoordinateTextBox.TabIndex = 3
        Me.YCoordinateTextBox.Text = "-"
        '
        'YCoordinateLabel
        '
        Me.YCoordinateLabel.Location = New System.Drawing.Point(70, 261)
        Me.YCoordinateLabel.Name = "YCoordinateLabel"
        Me.YCoordinateLabel.Size = New System.Drawing.Size(260, 24)
        Me.YCoordinateLabel.TabIndex = 2
        Me.YCoordinateLabel.Text = "Y-Coordinate of Axis"
        Me.YCoordinateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'XCoordinateTextBox
        '
        Me.XCoordinateTextBox.Location = New System.Drawing.Point(331, 28)
        Me.XCoordinateTextBox.Name = "XCoordinateTextBox"
        Me.XCoordinateTextBox.Size = New System.Drawing.Size(35, 42)
        Me.XCoordinateTextBox.TabIndex = 1
        Me.XCoordinateTextBox.Text = "-"
        '
        'XCoordinateLabel
        '
        Me.XCoordinateLabel.Location = New System.Drawing.Point(70, 42)
        Me.XCoordinateLabel.Name = "XCoordinateLabel"
        Me.XCoordinateLabel.Size = New System.Drawing.Size(260, 24)
        Me.XCoordinateLabel.TabIndex = 0
        Me.XCoordinateLabel.Text = "X-Coordinate"
        Me.XCoordinateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ExtraButton
        '
        Me.ExtraButton.Location = New System.Drawing.Point(23, 3140)
        Me.ExtraButton.Name = "ExtraButton"
        Me.ExtraButton.Size = New System.Drawing.Size(399, 69)
        Me.ExtraButton.TabIndex = 21
        Me.ExtraButton.Text = "UPDATE COORDS"
        Me.ExtraButton.UseVisualStyleBackColor = True
        '
        'GenerateMapImageButton
        '
        Me.GenerateMapImageButton.Location = New System.Drawing.Point(23, 883)
        Me.GenerateMapImageButton.Name = "GenerateMapImageButton"
        Me.GenerateMapImageButton.Size = New System.Drawing.Size(380, 69)
        Me.GenerateMapImageButton.TabIndex = 20
        Me.GenerateMapImageButton.Text = "Generate MapImage"
        Me.GenerateMapImageButton.UseVisualStyleBackColor = True
        '
        'ProgressButton
        '
        Me.ProgressButton.Location = New System.Drawing.Point(23, 65)
        Me.ProgressButton.Name = "ProgressButton"
        Me.ProgressButton.Size = New System.Drawing.Size(380, 69)
        Me.ProgressButton.TabIndex = 19
        Me.ProgressButton.Text = "Refresh"
        Me.ProgressButton.UseVisualStyleBackColor = True
        '
        'ThetaTextBox
        '
        Me.ThetaTextBox.Location = New System.Drawing.Point(54, 1518)
        Me.ThetaTextBox.Name = "ThetaTextBox"
        Me.ThetaTextBox.Size = New System.Drawing.Size(311, 42)
        Me.ThetaTextBox.TabIndex = 18
        Me.ThetaTextBox.Text = "-"
        '
        'ThetaLabel
        '
        Me.ThetaLabel.AutoSize = True
        Me.ThetaLabel.Location = New System.Drawing.Point(20, 1520)
        Me.ThetaLabel.Name = "ThetaLabel"
        Me.ThetaLabel.Size = New System.Drawing.Size(79, 24)
        Me.ThetaLabel.TabIndex = 17
        Me.ThetaLabel.Text = "Angle"
        '
        'ZoomTextBox
        '
        Me.ZoomTextBox.Location = New System.Drawing.Point(20, 30)
        Me.ZoomTextBox.Name = "ZoomTextBox"
        Me.ZoomTextBox.Size = New System.Drawing.Size(399, 42)
        Me.ZoomTextBox.TabIndex = 16
        Me.ZoomTextBox.Text = "20"
        '
        'ZoomLabel
        '
        Me.ZoomLabel.AutoSize = True
        Me.ZoomLabel.Location = New System.Drawing.Point(23, 287)
        Me.ZoomLabel.Name = "ZoomLabel"
        Me.ZoomLabel.Size = New System.Drawing.Size(294, 24)
        Me.ZoomLabel.TabIndex = 15
        Me.ZoomLabel.Text = "Z-Coord in Pixel"
        '
        'LatitudeTextBox
        '
        Me.LatitudeTextBox.Location = New System.Drawing.Point(20, 1087)
        Me.LatitudeTextBox.Name = "LatitudeTextBox"
        Me.LatitudeTextBox.Size = New System.Drawing.Size(399, 42)
        Me.LatitudeTextBox.TabIndex = 3
        Me.LatitudeTextBox.Text = "-"
        '
        'LatitudeLabel
        '
        Me.LatitudeLabel.AutoSize = True
        Me.LatitudeLabel.Location = New System.Drawing.Point(20, 405)
        Me.LatitudeLabel.Name = "LatitudeLabel"
        Me.LatitudeLabel.Size = New System.Drawing.Size(260, 24)
        Me.LatitudeLabel.TabIndex = 2
        Me.LatitudeLabel.Text = "Latitude"
        '
        'LongitudeTextBox
        '
        Me.LongitudeTextBox.Location = New System.Drawing.Point(20, 301)
        Me.LongitudeTextBox.Name = "LongitudeTextBox"
        Me.LongitudeTextBox.Size = New System.Drawing.Size(399, 42)
        Me.LongitudeTextBox.TabIndex = 1
        Me.LongitudeTextBox.Text = "-"
        '
        'LongitudeLabel
        '
        Me.LongitudeLabel.AutoSize = True
        Me.LongitudeLabel.Location = New System.Drawing.Point(17, 82)
        Me.LongitudeLabel.Name = "LongitudeLabel"
        Me.LongitudeLabel.Size = New System.Drawing.Size(301, 24)
        Me.LongitudeLabel.TabIndex = 0
        Me.LongitudeLabel.Text = "Longitude"
        '
        'MapPictureBox
        '
        Me.MapPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MapPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.MapPictureBox.Name = "MapPictureBox"
        Me.MapPictureBox.Size = New System.Drawing.Size(2270, 3529)
        Me.MapPictureBox.TabIndex = 1
        Me.MapPictureBox.TabStop = False
        '
        'MainTabControl
        '
        Me.MainTabControl.Controls.Add(Me.MapTabPage)
        Me.MainTabControl.Controls.Add(Me.BrowserTabPage)
        Me.MainTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabControl.Location = New System.Drawing.Point(1525, 0)
        Me.MainTabControl.Name = "MainTabControl"
        Me.MainTabControl.SelectedIndex = 0
        Me.MainTabControl.Size = New System.Drawing.Size(3530, 3524)
        Me.MainTabControl.TabIndex = 2
        '
        'MapTabPage
        '
        Me.MapTabPage.Controls.Add(Me.PixelLatitudeLabel)
        Me.MapTabPage.Controls.Add(Me.PixelLongitudeLabel)
        Me.MapTabPage.Controls.Add(Me.MapPictureBox)
        Me.MapTabPage.Location = New System.Drawing.Point(15, 68)
        Me.MapTabPage.Name = "MapTabPage"
        Me.MapTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.MapTabPage.Size = New System.Drawing.Size(2263, 3531)
        Me.MapTabPage.TabIndex = 0
        Me.MapTabPage.Text = "Screen Image Control Window"
        Me.MapTabPage.UseVisualStyleBackColor = True
        '
        'PixelLatitudeLabel
        '
        Me.PixelLatitudeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PixelLatitudeLabel.Location = New System.Drawing.Point(17, 77)
        Me.PixelLatitudeLabel.Name = "PixelLatitudeLabel"
        Me.PixelLatitudeLabel.Size = New System.Drawing.Size(380, 75)
        Me.PixelLatitudeLabel.TabIndex = 70
        Me.PixelLatitudeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PixelLongitudeLabel
        '
        Me.PixelLongitudeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PixelLongitudeLabel.Location = New System.Drawing.Point(17, 3)
        Me.PixelLongitudeLabel.Name = "PixelLongitudeLabel"
        Me.PixelLongitudeLabel.Size = New System.Drawing.Size(380, 75)
        Me.PixelLongitudeLabel.TabIndex = 69
        Me.PixelLongitudeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BrowserTabPage
        '
        Me.BrowserTabPage.Controls.Add(Me.DrawLineButton)
        Me.BrowserTabPage.Controls.Add(Me.LatitudeHintLabel)
        Me.BrowserTabPage.Controls.Add(Me.LongitudeHintLabel)
        Me.BrowserTabPage.Controls.Add(Me.MouseLongitudeLabel)
        Me.BrowserTabPage.Controls.Add(Me.MouseLatitudeLabel)
        Me.BrowserTabPage.Controls.Add(Me.AddressGroupBox)
        Me.BrowserTabPage.Controls.Add(Me.GoogleMapControl)
        Me.BrowserTabPage.Controls.Add(Me.WebBrowserControl)
        Me.BrowserTabPage.Location = New System.Drawing.Point(15, 68)
        Me.BrowserTabPage.Name = "BrowserTabPage"
        Me.BrowserTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.BrowserTabPage.Size = New System.Drawing.Size(2263, 3531)
        Me.BrowserTabPage.TabIndex = 1
        Me.BrowserTabPage.Text = "Google Controls Window"
        Me.BrowserTabPage.UseVisualStyleBackColor = True
        '
        'DrawLineButton
        '
        Me.DrawLineButton.Location = New System.Drawing.Point(818, 260)
        Me.DrawLineButton.Name = "DrawLineButton"
        Me.DrawLineButton.Size = New System.Drawing.Size(405, 74)
        Me.DrawLineButton.TabIndex = 80
        Me.DrawLineButton.Text = "btnDrawGDI"
        Me.DrawLineButton.UseVisualStyleBackColor = True
        '
        'LatitudeHintLabel
        '
        Me.LatitudeHintLabel.Location = New System.Drawing.Point(3532, 66)
        Me.LatitudeHintLabel.Name = "LatitudeHintLabel"
        Me.LatitudeHintLabel.Size = New System.Drawing.Size(286, 24)
        Me.LatitudeHintLabel.TabIndex = 79
        Me.LatitudeHintLabel.Text = "Latitude"
        Me.LatitudeHintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LongitudeHintLabel
        '
        Me.LongitudeHintLabel.Location = New System.Drawing.Point(2083, 42)
        Me.LongitudeHintLabel.Name = "LongitudeHintLabel"
        Me.LongitudeHintLabel.Size = New System.Drawing.Size(286, 24)
        Me.LongitudeHintLabel.TabIndex = 78
        Me.LongitudeHintLabel.Text = "Longitude"
        Me.LongitudeHintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MouseLongitudeLabel
        '
        Me.MouseLongitudeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MouseLongitudeLabel.Location = New System.Drawing.Point(385, 23)
        Me.MouseLongitudeLabel.Name = "MouseLongitudeLabel"
        Me.MouseLongitudeLabel.Size = New System.Drawing.Size(380, 75)
        Me.MouseLongitudeLabel.TabIndex = 43
        Me.MouseLongitudeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MouseLatitudeLabel
        '
        Me.MouseLatitudeLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MouseLatitudeLabel.Location = New System.Drawing.Point(3533, 23)
        Me.MouseLatitudeLabel.Name = "MouseLatitudeLabel"
        Me.MouseLatitudeLabel.Size = New System.Drawing.Size(380, 75)
        Me.MouseLatitudeLabel.TabIndex = 77
        Me.MouseLatitudeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AddressGroupBox
        '
        Me.AddressGroupBox.BackColor = System.Drawing.Color.Gray
        Me.AddressGroupBox.Controls.Add(Me.MapProviderComboBox)
        Me.AddressGroupBox.Controls.Add(Me.ProviderLabel)
        Me.AddressGroupBox.Controls.Add(Me.CountryTextBox)
        Me.AddressGroupBox.Controls.Add(Me.PassFreeToCoordButton)
        Me.AddressGroupBox.Controls.Add(Me.ZipCodeLabel)
        Me.AddressGroupBox.Controls.Add(Me.ZipCodeTextBox)
        Me.AddressGroupBox.Controls.Add(Me.CountryLabel)
        Me.AddressGroupBox.Controls.Add(Me.StateTextBox)
        Me.AddressGroupBox.Controls.Add(Me.CityLabel)
        Me.AddressGroupBox.Controls.Add(Me.CityTextBox)
        Me.AddressGroupBox.Controls.Add(Me.StreetLabel)
        Me.AddressGroupBox.Controls.Add(Me.StreetTextBox)
        Me.AddressGroupBox.Controls.Add(Me.SearchButton)
        Me.AddressGroupBox.Location = New System.Drawing.Point(26, 22)
        Me.AddressGroupBox.Name = "AddressGroupBox"
        Me.AddressGroupBox.Size = New System.Drawing.Size(2159, 391)
        Me.AddressGroupBox.TabIndex = 2
        Me.AddressGroupBox.TabStop = False
        Me.AddressGroupBox.Text = "Search Address Coordinates"
        '
        'MapProviderComboBox
        '
        Me.MapProviderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapProviderComboBox.FormattingEnabled = True
        Me.MapProviderComboBox.Location = New System.Drawing.Point(18, 373)
        Me.MapProviderComboBox.Name = "MapProviderComboBox"
        Me.MapProviderComboBox.Size = New System.Drawing.Size(1074, 67)
        Me.MapProviderComboBox.TabIndex = 257
        '
        'ProviderLabel
        '
        Me.ProviderLabel.ForeColor = System.Drawing.Color.White
        Me.ProviderLabel.Location = New System.Drawing.Point(18, 895)
        Me.ProviderLabel.Name = "ProviderLabel"
        Me.ProviderLabel.Size = New System.Drawing.Size(305, 24)
        Me.ProviderLabel.TabIndex = 82
        Me.ProviderLabel.Text = "Country"
        Me.ProviderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CountryTextBox
        '
        Me.CountryTextBox.Location = New System.Drawing.Point(17, 61)
        Me.CountryTextBox.Name = "CountryTextBox"
        Me.CountryTextBox.Size = New System.Drawing.Size(1596, 42)
        Me.CountryTextBox.TabIndex = 81
        '
        'PassFreeToCoordButton
        '
        Me.PassFreeToCoordButton.ForeColor = System.Drawing.Color.Black
        Me.PassFreeToCoordButton.Location = New System.Drawing.Point(17, 469)
        Me.PassFreeToCoordButton.Name = "PassFreeToCoordButton"
        Me.PassFreeToCoordButton.Size = New System.Drawing.Size(1596, 69)
        Me.PassFreeToCoordButton.TabIndex = 80
        Me.PassFreeToCoordButton.Text = "Address Coordinates"
        Me.PassFreeToCoordButton.UseVisualStyleBackColor = True
        '
        'ZipCodeLabel
        '
        Me.ZipCodeLabel.ForeColor = System.Drawing.Color.White
        Me.ZipCodeLabel.Location = New System.Drawing.Point(1103, 33)
        Me.ZipCodeLabel.Name = "ZipCodeLabel"
        Me.ZipCodeLabel.Size = New System.Drawing.Size(305, 24)
        Me.ZipCodeLabel.TabIndex = 79
        Me.ZipCodeLabel.Text = "C-Z-I"
        Me.ZipCodeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZipCodeTextBox
        '
        Me.ZipCodeTextBox.Location = New System.Drawing.Point(1103, 415)
        Me.ZipCodeTextBox.Name = "ZipCodeTextBox"
        Me.ZipCodeTextBox.Size = New System.Drawing.Size(302, 42)
        Me.ZipCodeTextBox.TabIndex = 78
        '
        'CountryLabel
        '
        Me.CountryLabel.ForeColor = System.Drawing.Color.White
        Me.CountryLabel.Location = New System.Drawing.Point(20, 33)
        Me.CountryLabel.Name = "CountryLabel"
        Me.CountryLabel.Size = New System.Drawing.Size(305, 24)
        Me.CountryLabel.TabIndex = 77
        Me.CountryLabel.Text = "A-Street Number"
        Me.CountryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StateTextBox
        '
        Me.StateTextBox.Location = New System.Drawing.Point(17, 415)
        Me.StateTextBox.Name = "StateTextBox"
        Me.StateTextBox.Size = New System.Drawing.Size(61, 42)
        Me.StateTextBox.TabIndex = 43
        '
        'CityLabel
        '
        Me.CityLabel.ForeColor = System.Drawing.Color.White
        Me.CityLabel.Location = New System.Drawing.Point(17, 296)
        Me.CityLabel.Name = "CityLabel"
        Me.CityLabel.Size = New System.Drawing.Size(305, 24)
        Me.CityLabel.TabIndex = 76
        Me.CityLabel.Text = "B-State"
        Me.CityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CityTextBox
        '
        Me.CityTextBox.Location = New System.Drawing.Point(17, 363)
        Me.CityTextBox.Name = "CityTextBox"
        Me.CityTextBox.Size = New System.Drawing.Size(1596, 42)
        Me.CityTextBox.TabIndex = 75
        '
        'StreetLabel
        '
        Me.StreetLabel.ForeColor = System.Drawing.Color.White
        Me.StreetLabel.Location = New System.Drawing.Point(17, 28)
        Me.StreetLabel.Name = "StreetLabel"
        Me.StreetLabel.Size = New System.Drawing.Size(305, 24)
        Me.StreetLabel.TabIndex = 74
        Me.StreetLabel.Text = "Street"
        Me.StreetLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StreetTextBox
        '
        Me.StreetTextBox.Location = New System.Drawing.Point(17, 78)
        Me.StreetTextBox.Name = "StreetTextBox"
        Me.StreetTextBox.Size = New System.Drawing.Size(1596, 42)
        Me.StreetTextBox.TabIndex = 73
        '
        'SearchButton
        '
        Me.SearchButton.ForeColor = System.Drawing.SystemColors.MenuText
        Me.SearchButton.Location = New System.Drawing.Point(17, 453)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(1596, 69)
        Me.SearchButton.TabIndex = 72
        Me.SearchButton.Text = "Address Coordinates - OpenStreetMaps"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'GoogleMapControl
        '
        Me.GoogleMapControl.Bearing = 20.0!
        Me.GoogleMapControl.CanDragMap = True
        Me.GoogleMapControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GoogleMapControl.EmptyTileColor = System.Drawing.Color.Navy
        Me.GoogleMapControl.GrayScaleMode = False
        Me.GoogleMapControl.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GoogleMapControl.LevelsKeepInMemory = 5
        Me.GoogleMapControl.Location = New System.Drawing.Point(3, 3)
        Me.GoogleMapControl.MarkersEnabled = True
        Me.GoogleMapControl.MaxZoom = 2
        Me.GoogleMapControl.MinZoom = 2
        Me.GoogleMapControl.MouseWheelZoomEnabled = True
        Me.GoogleMapControl.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.GoogleMapControl.Name = "GoogleMapControl"
        Me.GoogleMapControl.NegativeMode = False
        Me.GoogleMapControl.PolygonsEnabled = True
        Me.GoogleMapControl.RetryLoadTile = 0
        Me.GoogleMapControl.RoutesEnabled = True
        Me.GoogleMapControl.ScaleMode = GMap.NET.WindowsForms.ScaleModes.[Integer]
        Me.GoogleMapControl.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GoogleMapControl.ShowTileGridLines = False
        Me.GoogleMapControl.Size = New System.Drawing.Size(2270, 3529)
        Me.GoogleMapControl.TabIndex = 2
        Me.GoogleMapControl.Zoom = 0R
        '
        'WebBrowserControl
        '
        Me.WebBrowserControl.Location = New System.Drawing.Point(2102, 3)
        Me.WebBrowserControl.MinimumSize = New System.Drawing.Size(42, 42)
        Me.WebBrowserControl.Name = "WebBrowserControl"
        Me.WebBrowserControl.ScriptErrorsSuppressed = True
        Me.WebBrowserControl.Size = New System.Drawing.Size(3534, 3529)
        Me.WebBrowserControl.TabIndex = 1
        Me.WebBrowserControl.Visible = False
        '
        'FRM_MapLocateNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(3.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3535, 3524)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.MainGroupBox)
        Me.Name = "FRM_MapLocateNew"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "GIS & Topography Coordinates & Control"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainGroupBox.ResumeLayout(False)
        Me.MainGroupBox.PerformLayout()
        Me.PaidApiGroupBox.ResumeLayout(False)
        Me.PaidApiGroupBox.PerformLayout()
        Me.MapTypeGroupBox.ResumeLayout(False)
        Me.MapTypeGroupBox.PerformLayout()
        Me.CoordinatesGroupBox.ResumeLayout(False)
        Me.CoordinatesGroupBox.PerformLayout()
        CType(Me.MapPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTabControl.ResumeLayout(False)
        Me.MapTabPage.ResumeLayout(False)
        Me.BrowserTabPage.ResumeLayout(False)
        Me.AddressGroupBox.ResumeLayout(False)
        Me.AddressGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CoordinatesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents YCoordinateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents YCoordinateLabel As System.Windows.Forms.Label
    Friend WithEvents XCoordinateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XCoordinateLabel As System.Windows.Forms.Label
    Friend WithEvents ExtraButton As System.Windows.Forms.Button
    Friend WithEvents GenerateMapImageButton As System.Windows.Forms.Button
    Friend WithEvents ProgressButton As System.Windows.Forms.Button
    Friend WithEvents ThetaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ThetaLabel As System.Windows.Forms.Label
    Friend WithEvents ZoomTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ZoomLabel As System.Windows.Forms.Label
    Friend WithEvents LatitudeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LatitudeLabel As System.Windows.Forms.Label
    Friend WithEvents LongitudeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LongitudeLabel As System.Windows.Forms.Label
    Friend WithEvents MapPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents SatelliteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NormalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MapTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TerrainRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HybridRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ShowOptionLabel As System.Windows.Forms.Label
    Friend WithEvents ZoomFactorTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents OffsetYLabel As System.Windows.Forms.Label
    Friend WithEvents OffsetYTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OffsetXLabel As System.Windows.Forms.Label
    Friend WithEvents OffsetXTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SetMapButton As System.Windows.Forms.Button
    Friend WithEvents ShowOptionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents MapTabPage As System.Windows.Forms.TabPage
    Friend WithEvents BrowserTabPage As System.Windows.Forms.TabPage
    Friend WithEvents AddressGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents StreetLabel As System.Windows.Forms.Label
    Friend WithEvents StreetTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents WebBrowserControl As System.Windows.Forms.WebBrowser
    Friend WithEvents ZipCodeLabel As System.Windows.Forms.Label
    Friend WithEvents ZipCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CountryLabel As System.Windows.Forms.Label
    Friend WithEvents StateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CityLabel As System.Windows.Forms.Label
    Friend WithEvents CityTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProviderLabel As System.Windows.Forms.Label
    Friend WithEvents CountryTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PassFreeToCoordButton As System.Windows.Forms.Button
    Friend WithEvents ApiKeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PaidApiGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MapHeightLabel As System.Windows.Forms.Label
    Friend WithEvents MapHeightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MapWidthLabel As System.Windows.Forms.Label
    Friend WithEvents MapWidthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsePaidApiCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MapSourceLabel As System.Windows.Forms.Label
    Friend WithEvents PixelLatitudeLabel As System.Windows.Forms.Label
    Friend WithEvents PixelLongitudeLabel As System.Windows.Forms.Label
    Friend WithEvents GoogleMapControl As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents MapSourceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DrawLineButton As System.Windows.Forms.Button
    Friend WithEvents LatitudeHintLabel As System.Windows.Forms.Label
    Friend WithEvents LongitudeHintLabel As System.Windows.Forms.Label
    Friend WithEvents MouseLongitudeLabel As System.Windows.Forms.Label
    Friend WithEvents MouseLatitudeLabel As System.Windows.Forms.Label
    Friend WithEvents MapProviderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents EpsgButton As Elegant.Ui.Button
    Friend WithEvents EpsgComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents EpsgLabel As System.Windows.Forms.Label

End Class
