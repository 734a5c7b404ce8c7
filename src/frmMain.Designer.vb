<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.cmdDone = New System.Windows.Forms.Button
        Me.TabCtlHidden = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPageSettings = New System.Windows.Forms.TabPage
        Me.optBSRadioSettings = New System.Windows.Forms.RadioButton
        Me.optBSNetSettings = New System.Windows.Forms.RadioButton
        Me.cmdBottom_Settings = New System.Windows.Forms.Button
        Me.cmdDown_Settings = New System.Windows.Forms.Button
        Me.cmdUp_Settings = New System.Windows.Forms.Button
        Me.cmdTop_Settings = New System.Windows.Forms.Button
        Me.cmdSettingsDelete = New System.Windows.Forms.Button
        Me.cmdSettingsSave = New System.Windows.Forms.Button
        Me.dgvSettingsFields = New System.Windows.Forms.DataGridView
        Me.cboSelectSettings = New System.Windows.Forms.ComboBox
        Me.TabPageDefaults = New System.Windows.Forms.TabPage
        Me.optBSRadioDefault = New System.Windows.Forms.RadioButton
        Me.optBSNetDefault = New System.Windows.Forms.RadioButton
        Me.cmdBottom_Defaults = New System.Windows.Forms.Button
        Me.cmdDown_Defaults = New System.Windows.Forms.Button
        Me.cmdUp_Defaults = New System.Windows.Forms.Button
        Me.cmdTop_Defaults = New System.Windows.Forms.Button
        Me.cboSelectDefault = New System.Windows.Forms.ComboBox
        Me.cmdDefaultsDelete = New System.Windows.Forms.Button
        Me.cmdDefaultsSave = New System.Windows.Forms.Button
        Me.dgvDefaults = New System.Windows.Forms.DataGridView
        Me.TabPageProp = New System.Windows.Forms.TabPage
        Me.cmdScan4USB2Convert = New System.Windows.Forms.Button
        Me.cboDeviceSelectConvert = New System.Windows.Forms.ComboBox
        Me.lblSetttingLoc = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabPageUSB = New System.Windows.Forms.TabPage
        Me.optRadio = New System.Windows.Forms.RadioButton
        Me.optConnectOne = New System.Windows.Forms.RadioButton
        Me.cmdResetUnit = New System.Windows.Forms.Button
        Me.cmdWiFiScan = New System.Windows.Forms.Button
        Me.cmdScan4USBDevices = New System.Windows.Forms.Button
        Me.cboDeviceSelectUserSet = New System.Windows.Forms.ComboBox
        Me.dgvUserSettings = New System.Windows.Forms.DataGridView
        Me.cmdWriteUser = New System.Windows.Forms.Button
        Me.cmdRestoreDefaultSettings = New System.Windows.Forms.Button
        Me.TabPageFind = New System.Windows.Forms.TabPage
        Me.lblNoNetwork = New System.Windows.Forms.Label
        Me.SBar = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.cmdWebServer = New System.Windows.Forms.Button
        Me.lblMAC = New System.Windows.Forms.Label
        Me.lblMACDesc = New System.Windows.Forms.Label
        Me.cboAddress = New System.Windows.Forms.ComboBox
        Me.chkOnlyMP = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtMask = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.discovermac = New System.Windows.Forms.Button
        Me.listv = New System.Windows.Forms.ListView
        Me.TabPageIntro = New System.Windows.Forms.TabPage
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.cmdUpdatePID = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TabCtlHidden.SuspendLayout()
        Me.TabPageSettings.SuspendLayout()
        CType(Me.dgvSettingsFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDefaults.SuspendLayout()
        CType(Me.dgvDefaults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageProp.SuspendLayout()
        Me.TabPageUSB.SuspendLayout()
        CType(Me.dgvUserSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageFind.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageIntro.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdDone
        '
        Me.cmdDone.Location = New System.Drawing.Point(453, 500)
        Me.cmdDone.Name = "cmdDone"
        Me.cmdDone.Size = New System.Drawing.Size(185, 28)
        Me.cmdDone.TabIndex = 1
        Me.cmdDone.Text = "Done"
        Me.cmdDone.UseVisualStyleBackColor = True
        '
        'TabCtlHidden
        '
        Me.TabCtlHidden.Controls.Add(Me.TabPage1)
        Me.TabCtlHidden.Controls.Add(Me.TabPage2)
        Me.TabCtlHidden.Location = New System.Drawing.Point(16, 515)
        Me.TabCtlHidden.Name = "TabCtlHidden"
        Me.TabCtlHidden.SelectedIndex = 0
        Me.TabCtlHidden.Size = New System.Drawing.Size(310, 12)
        Me.TabCtlHidden.TabIndex = 2
        Me.TabCtlHidden.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(302, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(302, 0)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPageSettings
        '
        Me.TabPageSettings.Controls.Add(Me.optBSRadioSettings)
        Me.TabPageSettings.Controls.Add(Me.optBSNetSettings)
        Me.TabPageSettings.Controls.Add(Me.cmdBottom_Settings)
        Me.TabPageSettings.Controls.Add(Me.cmdDown_Settings)
        Me.TabPageSettings.Controls.Add(Me.cmdUp_Settings)
        Me.TabPageSettings.Controls.Add(Me.cmdTop_Settings)
        Me.TabPageSettings.Controls.Add(Me.cmdSettingsDelete)
        Me.TabPageSettings.Controls.Add(Me.cmdSettingsSave)
        Me.TabPageSettings.Controls.Add(Me.dgvSettingsFields)
        Me.TabPageSettings.Controls.Add(Me.cboSelectSettings)
        Me.TabPageSettings.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSettings.Name = "TabPageSettings"
        Me.TabPageSettings.Size = New System.Drawing.Size(618, 442)
        Me.TabPageSettings.TabIndex = 9
        Me.TabPageSettings.Text = "Settings"
        '
        'optBSRadioSettings
        '
        Me.optBSRadioSettings.AutoSize = True
        Me.optBSRadioSettings.Location = New System.Drawing.Point(33, 34)
        Me.optBSRadioSettings.Name = "optBSRadioSettings"
        Me.optBSRadioSettings.Size = New System.Drawing.Size(53, 17)
        Me.optBSRadioSettings.TabIndex = 14
        Me.optBSRadioSettings.TabStop = True
        Me.optBSRadioSettings.Text = "Radio"
        Me.optBSRadioSettings.UseVisualStyleBackColor = True
        Me.optBSRadioSettings.Visible = False
        '
        'optBSNetSettings
        '
        Me.optBSNetSettings.AutoSize = True
        Me.optBSNetSettings.Checked = True
        Me.optBSNetSettings.Location = New System.Drawing.Point(33, 18)
        Me.optBSNetSettings.Name = "optBSNetSettings"
        Me.optBSNetSettings.Size = New System.Drawing.Size(65, 17)
        Me.optBSNetSettings.TabIndex = 13
        Me.optBSNetSettings.TabStop = True
        Me.optBSNetSettings.Text = "Ethernet"
        Me.optBSNetSettings.UseVisualStyleBackColor = True
        Me.optBSNetSettings.Visible = False
        '
        'cmdBottom_Settings
        '
        Me.cmdBottom_Settings.Location = New System.Drawing.Point(199, 402)
        Me.cmdBottom_Settings.Name = "cmdBottom_Settings"
        Me.cmdBottom_Settings.Size = New System.Drawing.Size(55, 23)
        Me.cmdBottom_Settings.TabIndex = 12
        Me.cmdBottom_Settings.Text = "Bottom"
        Me.cmdBottom_Settings.UseVisualStyleBackColor = True
        Me.cmdBottom_Settings.Visible = False
        '
        'cmdDown_Settings
        '
        Me.cmdDown_Settings.Location = New System.Drawing.Point(138, 402)
        Me.cmdDown_Settings.Name = "cmdDown_Settings"
        Me.cmdDown_Settings.Size = New System.Drawing.Size(55, 23)
        Me.cmdDown_Settings.TabIndex = 11
        Me.cmdDown_Settings.Text = "Down"
        Me.cmdDown_Settings.UseVisualStyleBackColor = True
        Me.cmdDown_Settings.Visible = False
        '
        'cmdUp_Settings
        '
        Me.cmdUp_Settings.Location = New System.Drawing.Point(77, 402)
        Me.cmdUp_Settings.Name = "cmdUp_Settings"
        Me.cmdUp_Settings.Size = New System.Drawing.Size(55, 23)
        Me.cmdUp_Settings.TabIndex = 10
        Me.cmdUp_Settings.Text = "Up"
        Me.cmdUp_Settings.UseVisualStyleBackColor = True
        Me.cmdUp_Settings.Visible = False
        '
        'cmdTop_Settings
        '
        Me.cmdTop_Settings.Location = New System.Drawing.Point(16, 402)
        Me.cmdTop_Settings.Name = "cmdTop_Settings"
        Me.cmdTop_Settings.Size = New System.Drawing.Size(55, 23)
        Me.cmdTop_Settings.TabIndex = 9
        Me.cmdTop_Settings.Text = "Top"
        Me.cmdTop_Settings.UseVisualStyleBackColor = True
        Me.cmdTop_Settings.Visible = False
        '
        'cmdSettingsDelete
        '
        Me.cmdSettingsDelete.Location = New System.Drawing.Point(351, 402)
        Me.cmdSettingsDelete.Name = "cmdSettingsDelete"
        Me.cmdSettingsDelete.Size = New System.Drawing.Size(55, 23)
        Me.cmdSettingsDelete.TabIndex = 8
        Me.cmdSettingsDelete.Text = "Delete"
        Me.cmdSettingsDelete.UseVisualStyleBackColor = True
        Me.cmdSettingsDelete.Visible = False
        '
        'cmdSettingsSave
        '
        Me.cmdSettingsSave.Location = New System.Drawing.Point(437, 402)
        Me.cmdSettingsSave.Name = "cmdSettingsSave"
        Me.cmdSettingsSave.Size = New System.Drawing.Size(166, 23)
        Me.cmdSettingsSave.TabIndex = 7
        Me.cmdSettingsSave.Text = "Save to XML"
        Me.cmdSettingsSave.UseVisualStyleBackColor = True
        Me.cmdSettingsSave.Visible = False
        '
        'dgvSettingsFields
        '
        Me.dgvSettingsFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSettingsFields.Location = New System.Drawing.Point(16, 66)
        Me.dgvSettingsFields.MultiSelect = False
        Me.dgvSettingsFields.Name = "dgvSettingsFields"
        Me.dgvSettingsFields.Size = New System.Drawing.Size(587, 307)
        Me.dgvSettingsFields.TabIndex = 6
        Me.dgvSettingsFields.Visible = False
        '
        'cboSelectSettings
        '
        Me.cboSelectSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectSettings.FormattingEnabled = True
        Me.cboSelectSettings.Items.AddRange(New Object() {"Make Selection", "WiFi", "edlNet", "Base Station"})
        Me.cboSelectSettings.Location = New System.Drawing.Point(284, 30)
        Me.cboSelectSettings.Name = "cboSelectSettings"
        Me.cboSelectSettings.Size = New System.Drawing.Size(319, 21)
        Me.cboSelectSettings.TabIndex = 5
        '
        'TabPageDefaults
        '
        Me.TabPageDefaults.Controls.Add(Me.optBSRadioDefault)
        Me.TabPageDefaults.Controls.Add(Me.optBSNetDefault)
        Me.TabPageDefaults.Controls.Add(Me.cmdBottom_Defaults)
        Me.TabPageDefaults.Controls.Add(Me.cmdDown_Defaults)
        Me.TabPageDefaults.Controls.Add(Me.cmdUp_Defaults)
        Me.TabPageDefaults.Controls.Add(Me.cmdTop_Defaults)
        Me.TabPageDefaults.Controls.Add(Me.cboSelectDefault)
        Me.TabPageDefaults.Controls.Add(Me.cmdDefaultsDelete)
        Me.TabPageDefaults.Controls.Add(Me.cmdDefaultsSave)
        Me.TabPageDefaults.Controls.Add(Me.dgvDefaults)
        Me.TabPageDefaults.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDefaults.Name = "TabPageDefaults"
        Me.TabPageDefaults.Size = New System.Drawing.Size(618, 442)
        Me.TabPageDefaults.TabIndex = 4
        Me.TabPageDefaults.Text = "Defaults"
        Me.TabPageDefaults.UseVisualStyleBackColor = True
        '
        'optBSRadioDefault
        '
        Me.optBSRadioDefault.AutoSize = True
        Me.optBSRadioDefault.Location = New System.Drawing.Point(139, 32)
        Me.optBSRadioDefault.Name = "optBSRadioDefault"
        Me.optBSRadioDefault.Size = New System.Drawing.Size(53, 17)
        Me.optBSRadioDefault.TabIndex = 18
        Me.optBSRadioDefault.Text = "Radio"
        Me.optBSRadioDefault.UseVisualStyleBackColor = True
        Me.optBSRadioDefault.Visible = False
        '
        'optBSNetDefault
        '
        Me.optBSNetDefault.AutoSize = True
        Me.optBSNetDefault.Checked = True
        Me.optBSNetDefault.Location = New System.Drawing.Point(139, 14)
        Me.optBSNetDefault.Name = "optBSNetDefault"
        Me.optBSNetDefault.Size = New System.Drawing.Size(65, 17)
        Me.optBSNetDefault.TabIndex = 17
        Me.optBSNetDefault.TabStop = True
        Me.optBSNetDefault.Text = "Ethernet"
        Me.optBSNetDefault.UseVisualStyleBackColor = True
        Me.optBSNetDefault.Visible = False
        '
        'cmdBottom_Defaults
        '
        Me.cmdBottom_Defaults.Location = New System.Drawing.Point(210, 399)
        Me.cmdBottom_Defaults.Name = "cmdBottom_Defaults"
        Me.cmdBottom_Defaults.Size = New System.Drawing.Size(55, 23)
        Me.cmdBottom_Defaults.TabIndex = 16
        Me.cmdBottom_Defaults.Text = "Bottom"
        Me.cmdBottom_Defaults.UseVisualStyleBackColor = True
        Me.cmdBottom_Defaults.Visible = False
        '
        'cmdDown_Defaults
        '
        Me.cmdDown_Defaults.Location = New System.Drawing.Point(149, 399)
        Me.cmdDown_Defaults.Name = "cmdDown_Defaults"
        Me.cmdDown_Defaults.Size = New System.Drawing.Size(55, 23)
        Me.cmdDown_Defaults.TabIndex = 15
        Me.cmdDown_Defaults.Text = "Down"
        Me.cmdDown_Defaults.UseVisualStyleBackColor = True
        Me.cmdDown_Defaults.Visible = False
        '
        'cmdUp_Defaults
        '
        Me.cmdUp_Defaults.Location = New System.Drawing.Point(88, 399)
        Me.cmdUp_Defaults.Name = "cmdUp_Defaults"
        Me.cmdUp_Defaults.Size = New System.Drawing.Size(55, 23)
        Me.cmdUp_Defaults.TabIndex = 14
        Me.cmdUp_Defaults.Text = "Up"
        Me.cmdUp_Defaults.UseVisualStyleBackColor = True
        Me.cmdUp_Defaults.Visible = False
        '
        'cmdTop_Defaults
        '
        Me.cmdTop_Defaults.Location = New System.Drawing.Point(27, 399)
        Me.cmdTop_Defaults.Name = "cmdTop_Defaults"
        Me.cmdTop_Defaults.Size = New System.Drawing.Size(55, 23)
        Me.cmdTop_Defaults.TabIndex = 13
        Me.cmdTop_Defaults.Text = "Top"
        Me.cmdTop_Defaults.UseVisualStyleBackColor = True
        Me.cmdTop_Defaults.Visible = False
        '
        'cboSelectDefault
        '
        Me.cboSelectDefault.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSelectDefault.FormattingEnabled = True
        Me.cboSelectDefault.Items.AddRange(New Object() {"Make Selection", "WiFi", "edlNet", "Base Station"})
        Me.cboSelectDefault.Location = New System.Drawing.Point(344, 13)
        Me.cboSelectDefault.Name = "cboSelectDefault"
        Me.cboSelectDefault.Size = New System.Drawing.Size(245, 21)
        Me.cboSelectDefault.TabIndex = 4
        '
        'cmdDefaultsDelete
        '
        Me.cmdDefaultsDelete.Location = New System.Drawing.Point(327, 399)
        Me.cmdDefaultsDelete.Name = "cmdDefaultsDelete"
        Me.cmdDefaultsDelete.Size = New System.Drawing.Size(76, 23)
        Me.cmdDefaultsDelete.TabIndex = 3
        Me.cmdDefaultsDelete.Text = "Delete"
        Me.cmdDefaultsDelete.UseVisualStyleBackColor = True
        Me.cmdDefaultsDelete.Visible = False
        '
        'cmdDefaultsSave
        '
        Me.cmdDefaultsSave.Location = New System.Drawing.Point(423, 399)
        Me.cmdDefaultsSave.Name = "cmdDefaultsSave"
        Me.cmdDefaultsSave.Size = New System.Drawing.Size(166, 23)
        Me.cmdDefaultsSave.TabIndex = 2
        Me.cmdDefaultsSave.Text = "Save to XML"
        Me.cmdDefaultsSave.UseVisualStyleBackColor = True
        Me.cmdDefaultsSave.Visible = False
        '
        'dgvDefaults
        '
        Me.dgvDefaults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDefaults.Location = New System.Drawing.Point(27, 49)
        Me.dgvDefaults.Name = "dgvDefaults"
        Me.dgvDefaults.Size = New System.Drawing.Size(562, 329)
        Me.dgvDefaults.TabIndex = 1
        Me.dgvDefaults.Visible = False
        '
        'TabPageProp
        '
        Me.TabPageProp.Controls.Add(Me.GroupBox1)
        Me.TabPageProp.Controls.Add(Me.lblSetttingLoc)
        Me.TabPageProp.Controls.Add(Me.Label3)
        Me.TabPageProp.Location = New System.Drawing.Point(4, 22)
        Me.TabPageProp.Name = "TabPageProp"
        Me.TabPageProp.Size = New System.Drawing.Size(618, 442)
        Me.TabPageProp.TabIndex = 8
        Me.TabPageProp.Text = "Misc"
        Me.TabPageProp.UseVisualStyleBackColor = True
        '
        'cmdScan4USB2Convert
        '
        Me.cmdScan4USB2Convert.Enabled = False
        Me.cmdScan4USB2Convert.Location = New System.Drawing.Point(504, 173)
        Me.cmdScan4USB2Convert.Name = "cmdScan4USB2Convert"
        Me.cmdScan4USB2Convert.Size = New System.Drawing.Size(63, 21)
        Me.cmdScan4USB2Convert.TabIndex = 6
        Me.cmdScan4USB2Convert.Text = "Refresh"
        Me.cmdScan4USB2Convert.UseVisualStyleBackColor = True
        '
        'cboDeviceSelectConvert
        '
        Me.cboDeviceSelectConvert.FormattingEnabled = True
        Me.cboDeviceSelectConvert.Location = New System.Drawing.Point(13, 173)
        Me.cboDeviceSelectConvert.Name = "cboDeviceSelectConvert"
        Me.cboDeviceSelectConvert.Size = New System.Drawing.Size(485, 21)
        Me.cboDeviceSelectConvert.TabIndex = 5
        '
        'lblSetttingLoc
        '
        Me.lblSetttingLoc.AutoEllipsis = True
        Me.lblSetttingLoc.Location = New System.Drawing.Point(120, 335)
        Me.lblSetttingLoc.Name = "lblSetttingLoc"
        Me.lblSetttingLoc.Size = New System.Drawing.Size(478, 90)
        Me.lblSetttingLoc.TabIndex = 1
        Me.lblSetttingLoc.Text = " "
        '
        'Label3
        '
        Me.Label3.AutoEllipsis = True
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 335)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Settings Location:"
        '
        'TabPageUSB
        '
        Me.TabPageUSB.Controls.Add(Me.optRadio)
        Me.TabPageUSB.Controls.Add(Me.optConnectOne)
        Me.TabPageUSB.Controls.Add(Me.cmdResetUnit)
        Me.TabPageUSB.Controls.Add(Me.cmdWiFiScan)
        Me.TabPageUSB.Controls.Add(Me.cmdScan4USBDevices)
        Me.TabPageUSB.Controls.Add(Me.cboDeviceSelectUserSet)
        Me.TabPageUSB.Controls.Add(Me.dgvUserSettings)
        Me.TabPageUSB.Controls.Add(Me.cmdWriteUser)
        Me.TabPageUSB.Controls.Add(Me.cmdRestoreDefaultSettings)
        Me.TabPageUSB.Location = New System.Drawing.Point(4, 22)
        Me.TabPageUSB.Name = "TabPageUSB"
        Me.TabPageUSB.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUSB.Size = New System.Drawing.Size(618, 442)
        Me.TabPageUSB.TabIndex = 1
        Me.TabPageUSB.Text = "USB"
        Me.TabPageUSB.UseVisualStyleBackColor = True
        '
        'optRadio
        '
        Me.optRadio.AutoSize = True
        Me.optRadio.Location = New System.Drawing.Point(380, 50)
        Me.optRadio.Name = "optRadio"
        Me.optRadio.Size = New System.Drawing.Size(53, 17)
        Me.optRadio.TabIndex = 9
        Me.optRadio.Text = "Radio"
        Me.optRadio.UseVisualStyleBackColor = True
        '
        'optConnectOne
        '
        Me.optConnectOne.AutoSize = True
        Me.optConnectOne.Checked = True
        Me.optConnectOne.Location = New System.Drawing.Point(83, 50)
        Me.optConnectOne.Name = "optConnectOne"
        Me.optConnectOne.Size = New System.Drawing.Size(122, 17)
        Me.optConnectOne.TabIndex = 8
        Me.optConnectOne.TabStop = True
        Me.optConnectOne.Text = "Ethernet Connection"
        Me.optConnectOne.UseVisualStyleBackColor = True
        '
        'cmdResetUnit
        '
        Me.cmdResetUnit.Enabled = False
        Me.cmdResetUnit.Location = New System.Drawing.Point(168, 398)
        Me.cmdResetUnit.Name = "cmdResetUnit"
        Me.cmdResetUnit.Size = New System.Drawing.Size(120, 29)
        Me.cmdResetUnit.TabIndex = 5
        Me.cmdResetUnit.Text = "Reset Unit"
        Me.cmdResetUnit.UseVisualStyleBackColor = True
        '
        'cmdWiFiScan
        '
        Me.cmdWiFiScan.Enabled = False
        Me.cmdWiFiScan.Location = New System.Drawing.Point(313, 398)
        Me.cmdWiFiScan.Name = "cmdWiFiScan"
        Me.cmdWiFiScan.Size = New System.Drawing.Size(120, 29)
        Me.cmdWiFiScan.TabIndex = 0
        Me.cmdWiFiScan.Text = "Scan for WiFi access"
        Me.cmdWiFiScan.UseVisualStyleBackColor = True
        '
        'cmdScan4USBDevices
        '
        Me.cmdScan4USBDevices.Enabled = False
        Me.cmdScan4USBDevices.Location = New System.Drawing.Point(515, 18)
        Me.cmdScan4USBDevices.Name = "cmdScan4USBDevices"
        Me.cmdScan4USBDevices.Size = New System.Drawing.Size(63, 21)
        Me.cmdScan4USBDevices.TabIndex = 4
        Me.cmdScan4USBDevices.Text = "Refresh"
        Me.cmdScan4USBDevices.UseVisualStyleBackColor = True
        '
        'cboDeviceSelectUserSet
        '
        Me.cboDeviceSelectUserSet.FormattingEnabled = True
        Me.cboDeviceSelectUserSet.Location = New System.Drawing.Point(24, 18)
        Me.cboDeviceSelectUserSet.Name = "cboDeviceSelectUserSet"
        Me.cboDeviceSelectUserSet.Size = New System.Drawing.Size(485, 21)
        Me.cboDeviceSelectUserSet.TabIndex = 3
        '
        'dgvUserSettings
        '
        Me.dgvUserSettings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUserSettings.Enabled = False
        Me.dgvUserSettings.Location = New System.Drawing.Point(24, 73)
        Me.dgvUserSettings.Name = "dgvUserSettings"
        Me.dgvUserSettings.Size = New System.Drawing.Size(554, 310)
        Me.dgvUserSettings.TabIndex = 2
        Me.dgvUserSettings.Visible = False
        '
        'cmdWriteUser
        '
        Me.cmdWriteUser.Enabled = False
        Me.cmdWriteUser.Location = New System.Drawing.Point(458, 398)
        Me.cmdWriteUser.Name = "cmdWriteUser"
        Me.cmdWriteUser.Size = New System.Drawing.Size(120, 29)
        Me.cmdWriteUser.TabIndex = 1
        Me.cmdWriteUser.Text = "Write Out"
        Me.cmdWriteUser.UseVisualStyleBackColor = True
        '
        'cmdRestoreDefaultSettings
        '
        Me.cmdRestoreDefaultSettings.Enabled = False
        Me.cmdRestoreDefaultSettings.Location = New System.Drawing.Point(23, 398)
        Me.cmdRestoreDefaultSettings.Name = "cmdRestoreDefaultSettings"
        Me.cmdRestoreDefaultSettings.Size = New System.Drawing.Size(120, 29)
        Me.cmdRestoreDefaultSettings.TabIndex = 0
        Me.cmdRestoreDefaultSettings.Text = "Restore Default"
        Me.cmdRestoreDefaultSettings.UseVisualStyleBackColor = True
        '
        'TabPageFind
        '
        Me.TabPageFind.Controls.Add(Me.lblNoNetwork)
        Me.TabPageFind.Controls.Add(Me.SBar)
        Me.TabPageFind.Controls.Add(Me.cmdWebServer)
        Me.TabPageFind.Controls.Add(Me.lblMAC)
        Me.TabPageFind.Controls.Add(Me.lblMACDesc)
        Me.TabPageFind.Controls.Add(Me.cboAddress)
        Me.TabPageFind.Controls.Add(Me.chkOnlyMP)
        Me.TabPageFind.Controls.Add(Me.Label2)
        Me.TabPageFind.Controls.Add(Me.txtMask)
        Me.TabPageFind.Controls.Add(Me.Label1)
        Me.TabPageFind.Controls.Add(Me.discovermac)
        Me.TabPageFind.Controls.Add(Me.listv)
        Me.TabPageFind.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFind.Name = "TabPageFind"
        Me.TabPageFind.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFind.Size = New System.Drawing.Size(618, 442)
        Me.TabPageFind.TabIndex = 0
        Me.TabPageFind.Text = "Find"
        Me.TabPageFind.UseVisualStyleBackColor = True
        '
        'lblNoNetwork
        '
        Me.lblNoNetwork.AutoSize = True
        Me.lblNoNetwork.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoNetwork.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoNetwork.ForeColor = System.Drawing.Color.Red
        Me.lblNoNetwork.Location = New System.Drawing.Point(32, 381)
        Me.lblNoNetwork.Name = "lblNoNetwork"
        Me.lblNoNetwork.Size = New System.Drawing.Size(271, 17)
        Me.lblNoNetwork.TabIndex = 23
        Me.lblNoNetwork.Text = "No network connections were found."
        Me.lblNoNetwork.Visible = False
        '
        'SBar
        '
        Me.SBar.Dock = System.Windows.Forms.DockStyle.None
        Me.SBar.Location = New System.Drawing.Point(32, 415)
        Me.SBar.Name = "SBar"
        Me.SBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.SBar.ShowPanels = True
        Me.SBar.Size = New System.Drawing.Size(549, 24)
        Me.SBar.SizingGrip = False
        Me.SBar.TabIndex = 22
        Me.SBar.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 549
        '
        'cmdWebServer
        '
        Me.cmdWebServer.Location = New System.Drawing.Point(268, 90)
        Me.cmdWebServer.Name = "cmdWebServer"
        Me.cmdWebServer.Size = New System.Drawing.Size(127, 24)
        Me.cmdWebServer.TabIndex = 21
        Me.cmdWebServer.Text = "Web Server Address..."
        Me.cmdWebServer.UseVisualStyleBackColor = True
        Me.cmdWebServer.Visible = False
        '
        'lblMAC
        '
        Me.lblMAC.AutoSize = True
        Me.lblMAC.Location = New System.Drawing.Point(470, 27)
        Me.lblMAC.Margin = New System.Windows.Forms.Padding(1, 0, 3, 0)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(0, 13)
        Me.lblMAC.TabIndex = 20
        '
        'lblMACDesc
        '
        Me.lblMACDesc.AutoSize = True
        Me.lblMACDesc.Location = New System.Drawing.Point(436, 27)
        Me.lblMACDesc.Margin = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.lblMACDesc.Name = "lblMACDesc"
        Me.lblMACDesc.Size = New System.Drawing.Size(33, 13)
        Me.lblMACDesc.TabIndex = 19
        Me.lblMACDesc.Text = "MAC:"
        '
        'cboAddress
        '
        Me.cboAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAddress.FormattingEnabled = True
        Me.cboAddress.Location = New System.Drawing.Point(150, 24)
        Me.cboAddress.Name = "cboAddress"
        Me.cboAddress.Size = New System.Drawing.Size(158, 21)
        Me.cboAddress.TabIndex = 18
        '
        'chkOnlyMP
        '
        Me.chkOnlyMP.AutoSize = True
        Me.chkOnlyMP.Checked = True
        Me.chkOnlyMP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyMP.Location = New System.Drawing.Point(32, 95)
        Me.chkOnlyMP.Name = "chkOnlyMP"
        Me.chkOnlyMP.Size = New System.Drawing.Size(140, 17)
        Me.chkOnlyMP.TabIndex = 17
        Me.chkOnlyMP.Text = "Only edlNet and edlWiFi"
        Me.chkOnlyMP.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(64, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Subnet Mask:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMask
        '
        Me.txtMask.Location = New System.Drawing.Point(150, 54)
        Me.txtMask.Name = "txtMask"
        Me.txtMask.Size = New System.Drawing.Size(158, 20)
        Me.txtMask.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(39, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 20)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Computer Address:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'discovermac
        '
        Me.discovermac.Location = New System.Drawing.Point(437, 90)
        Me.discovermac.Name = "discovermac"
        Me.discovermac.Size = New System.Drawing.Size(144, 24)
        Me.discovermac.TabIndex = 13
        Me.discovermac.Text = "Discover IP Addresses"
        '
        'listv
        '
        Me.listv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.listv.FullRowSelect = True
        Me.listv.GridLines = True
        Me.listv.Location = New System.Drawing.Point(32, 118)
        Me.listv.Name = "listv"
        Me.listv.Size = New System.Drawing.Size(549, 251)
        Me.listv.TabIndex = 12
        Me.listv.UseCompatibleStateImageBehavior = False
        Me.listv.View = System.Windows.Forms.View.Details
        '
        'TabPageIntro
        '
        Me.TabPageIntro.Controls.Add(Me.WebBrowser1)
        Me.TabPageIntro.Location = New System.Drawing.Point(4, 22)
        Me.TabPageIntro.Name = "TabPageIntro"
        Me.TabPageIntro.Size = New System.Drawing.Size(618, 442)
        Me.TabPageIntro.TabIndex = 7
        Me.TabPageIntro.Text = "Introduction"
        Me.TabPageIntro.UseVisualStyleBackColor = True
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowNavigation = False
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.Margin = New System.Windows.Forms.Padding(0)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(618, 442)
        Me.WebBrowser1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageIntro)
        Me.TabControl1.Controls.Add(Me.TabPageFind)
        Me.TabControl1.Controls.Add(Me.TabPageUSB)
        Me.TabControl1.Controls.Add(Me.TabPageProp)
        Me.TabControl1.Controls.Add(Me.TabPageDefaults)
        Me.TabControl1.Controls.Add(Me.TabPageSettings)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(626, 468)
        Me.TabControl1.TabIndex = 0
        '
        'cmdUpdatePID
        '
        Me.cmdUpdatePID.Enabled = False
        Me.cmdUpdatePID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdatePID.Location = New System.Drawing.Point(418, 211)
        Me.cmdUpdatePID.Name = "cmdUpdatePID"
        Me.cmdUpdatePID.Size = New System.Drawing.Size(149, 23)
        Me.cmdUpdatePID.TabIndex = 7
        Me.cmdUpdatePID.Text = "Convert to Default PID"
        Me.cmdUpdatePID.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cmdUpdatePID)
        Me.GroupBox1.Controls.Add(Me.cmdScan4USB2Convert)
        Me.GroupBox1.Controls.Add(Me.cboDeviceSelectConvert)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(19, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(578, 240)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Defaul PID"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(18, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(549, 145)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 540)
        Me.Controls.Add(Me.TabCtlHidden)
        Me.Controls.Add(Me.cmdDone)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Marathon Products Configuration Utility"
        Me.TabCtlHidden.ResumeLayout(False)
        Me.TabPageSettings.ResumeLayout(False)
        Me.TabPageSettings.PerformLayout()
        CType(Me.dgvSettingsFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDefaults.ResumeLayout(False)
        Me.TabPageDefaults.PerformLayout()
        CType(Me.dgvDefaults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageProp.ResumeLayout(False)
        Me.TabPageProp.PerformLayout()
        Me.TabPageUSB.ResumeLayout(False)
        Me.TabPageUSB.PerformLayout()
        CType(Me.dgvUserSettings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageFind.ResumeLayout(False)
        Me.TabPageFind.PerformLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageIntro.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents TabCtlHidden As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPageSettings As System.Windows.Forms.TabPage
    Friend WithEvents cmdBottom_Settings As System.Windows.Forms.Button
    Friend WithEvents cmdDown_Settings As System.Windows.Forms.Button
    Friend WithEvents cmdUp_Settings As System.Windows.Forms.Button
    Friend WithEvents cmdTop_Settings As System.Windows.Forms.Button
    Friend WithEvents cmdSettingsDelete As System.Windows.Forms.Button
    Friend WithEvents cmdSettingsSave As System.Windows.Forms.Button
    Friend WithEvents dgvSettingsFields As System.Windows.Forms.DataGridView
    Friend WithEvents cboSelectSettings As System.Windows.Forms.ComboBox
    Friend WithEvents TabPageDefaults As System.Windows.Forms.TabPage
    Friend WithEvents optBSRadioDefault As System.Windows.Forms.RadioButton
    Friend WithEvents optBSNetDefault As System.Windows.Forms.RadioButton
    Friend WithEvents cmdBottom_Defaults As System.Windows.Forms.Button
    Friend WithEvents cmdDown_Defaults As System.Windows.Forms.Button
    Friend WithEvents cmdUp_Defaults As System.Windows.Forms.Button
    Friend WithEvents cmdTop_Defaults As System.Windows.Forms.Button
    Friend WithEvents cboSelectDefault As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDefaultsDelete As System.Windows.Forms.Button
    Friend WithEvents cmdDefaultsSave As System.Windows.Forms.Button
    Friend WithEvents dgvDefaults As System.Windows.Forms.DataGridView
    Friend WithEvents TabPageProp As System.Windows.Forms.TabPage
    Friend WithEvents lblSetttingLoc As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabPageUSB As System.Windows.Forms.TabPage
    Friend WithEvents optRadio As System.Windows.Forms.RadioButton
    Friend WithEvents optConnectOne As System.Windows.Forms.RadioButton
    Friend WithEvents cmdResetUnit As System.Windows.Forms.Button
    Friend WithEvents cmdWiFiScan As System.Windows.Forms.Button
    Friend WithEvents cmdScan4USBDevices As System.Windows.Forms.Button
    Friend WithEvents cboDeviceSelectUserSet As System.Windows.Forms.ComboBox
    Friend WithEvents dgvUserSettings As System.Windows.Forms.DataGridView
    Friend WithEvents cmdWriteUser As System.Windows.Forms.Button
    Friend WithEvents cmdRestoreDefaultSettings As System.Windows.Forms.Button
    Friend WithEvents TabPageFind As System.Windows.Forms.TabPage
    Friend WithEvents SBar As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents cmdWebServer As System.Windows.Forms.Button
    Friend WithEvents lblMAC As System.Windows.Forms.Label
    Friend WithEvents lblMACDesc As System.Windows.Forms.Label
    Friend WithEvents cboAddress As System.Windows.Forms.ComboBox
    Friend WithEvents chkOnlyMP As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMask As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents discovermac As System.Windows.Forms.Button
    Friend WithEvents listv As System.Windows.Forms.ListView
    Friend WithEvents TabPageIntro As System.Windows.Forms.TabPage
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents optBSRadioSettings As System.Windows.Forms.RadioButton
    Friend WithEvents optBSNetSettings As System.Windows.Forms.RadioButton
    Friend WithEvents lblNoNetwork As System.Windows.Forms.Label
    Friend WithEvents cmdScan4USB2Convert As System.Windows.Forms.Button
    Friend WithEvents cboDeviceSelectConvert As System.Windows.Forms.ComboBox
    Friend WithEvents cmdUpdatePID As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
