<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScanWiFi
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
        Me.dgvWiFiScan = New System.Windows.Forms.DataGridView
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.cmdScan = New System.Windows.Forms.Button
        Me.lblWait = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblAI = New System.Windows.Forms.Label
        Me.pbarConnection = New System.Windows.Forms.ProgressBar
        CType(Me.dgvWiFiScan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvWiFiScan
        '
        Me.dgvWiFiScan.AllowUserToAddRows = False
        Me.dgvWiFiScan.AllowUserToDeleteRows = False
        Me.dgvWiFiScan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvWiFiScan.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWiFiScan.Location = New System.Drawing.Point(12, 12)
        Me.dgvWiFiScan.MultiSelect = False
        Me.dgvWiFiScan.Name = "dgvWiFiScan"
        Me.dgvWiFiScan.RowHeadersVisible = False
        Me.dgvWiFiScan.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvWiFiScan.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.dgvWiFiScan.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvWiFiScan.Size = New System.Drawing.Size(355, 260)
        Me.dgvWiFiScan.TabIndex = 3
        '
        'cmdSelect
        '
        Me.cmdSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelect.Location = New System.Drawing.Point(267, 303)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(100, 32)
        Me.cmdSelect.TabIndex = 4
        Me.cmdSelect.Text = "Select Service"
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'cmdScan
        '
        Me.cmdScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdScan.Location = New System.Drawing.Point(12, 303)
        Me.cmdScan.Name = "cmdScan"
        Me.cmdScan.Size = New System.Drawing.Size(100, 32)
        Me.cmdScan.TabIndex = 5
        Me.cmdScan.Text = "Scan"
        Me.cmdScan.UseVisualStyleBackColor = True
        '
        'lblWait
        '
        Me.lblWait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWait.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWait.ForeColor = System.Drawing.Color.Blue
        Me.lblWait.Location = New System.Drawing.Point(12, 100)
        Me.lblWait.Name = "lblWait"
        Me.lblWait.Size = New System.Drawing.Size(355, 45)
        Me.lblWait.TabIndex = 6
        Me.lblWait.Text = "Please wait for scan to complete."
        Me.lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWait.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(141, 303)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 32)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 275)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(355, 25)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Encryption: Open, WPA_PSK, or WPA2-PSK"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAI
        '
        Me.lblAI.AutoSize = True
        Me.lblAI.BackColor = System.Drawing.SystemColors.Control
        Me.lblAI.Location = New System.Drawing.Point(12, 338)
        Me.lblAI.Name = "lblAI"
        Me.lblAI.Size = New System.Drawing.Size(0, 13)
        Me.lblAI.TabIndex = 9
        '
        'pbarConnection
        '
        Me.pbarConnection.Location = New System.Drawing.Point(10, 343)
        Me.pbarConnection.Name = "pbarConnection"
        Me.pbarConnection.Size = New System.Drawing.Size(357, 8)
        Me.pbarConnection.Step = 1
        Me.pbarConnection.TabIndex = 10
        Me.pbarConnection.Visible = False
        '
        'frmScanWiFi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 358)
        Me.Controls.Add(Me.pbarConnection)
        Me.Controls.Add(Me.lblAI)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblWait)
        Me.Controls.Add(Me.cmdScan)
        Me.Controls.Add(Me.cmdSelect)
        Me.Controls.Add(Me.dgvWiFiScan)
        Me.Name = "frmScanWiFi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ScanWiFi"
        CType(Me.dgvWiFiScan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvWiFiScan As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSelect As System.Windows.Forms.Button
    Friend WithEvents cmdScan As System.Windows.Forms.Button
    Friend WithEvents lblWait As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblAI As System.Windows.Forms.Label
    Friend WithEvents pbarConnection As System.Windows.Forms.ProgressBar
End Class
