<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigurationDialog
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
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cboCOMPort = New System.Windows.Forms.ComboBox
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.cboPowerOnMechanism = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.chkRemotePowerOnEnabled = New System.Windows.Forms.CheckBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.chkDetermineOperateMode = New System.Windows.Forms.CheckBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.chkShowControlPanelOnStartup = New System.Windows.Forms.CheckBox
		Me.txtRemoteAddress = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.optRemote = New System.Windows.Forms.RadioButton
		Me.optLocal = New System.Windows.Forms.RadioButton
		Me.Label7 = New System.Windows.Forms.Label
		Me.txtNetworkPort = New System.Windows.Forms.TextBox
		Me.GroupBox5 = New System.Windows.Forms.GroupBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.Label11 = New System.Windows.Forms.Label
		Me.optHTTP = New System.Windows.Forms.RadioButton
		Me.Label10 = New System.Windows.Forms.Label
		Me.optTCP = New System.Windows.Forms.RadioButton
		Me.Label8 = New System.Windows.Forms.Label
		Me.chkAllowRemoteConnections = New System.Windows.Forms.CheckBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.GroupBox6 = New System.Windows.Forms.GroupBox
		Me.optLogger32Radio2 = New System.Windows.Forms.RadioButton
		Me.Label15 = New System.Windows.Forms.Label
		Me.optLogger32Radio1 = New System.Windows.Forms.RadioButton
		Me.chkLogger32Enabled = New System.Windows.Forms.CheckBox
		Me.Label19 = New System.Windows.Forms.Label
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.GroupBox5.SuspendLayout()
		Me.GroupBox6.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdOK
		'
		Me.cmdOK.Location = New System.Drawing.Point(588, 308)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.Size = New System.Drawing.Size(75, 23)
		Me.cmdOK.TabIndex = 5
		Me.cmdOK.Text = "OK"
		Me.cmdOK.UseVisualStyleBackColor = True
		'
		'cmdCancel
		'
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.Location = New System.Drawing.Point(668, 308)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
		Me.cmdCancel.TabIndex = 6
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		'
		'cboCOMPort
		'
		Me.cboCOMPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboCOMPort.FormattingEnabled = True
		Me.cboCOMPort.Location = New System.Drawing.Point(8, 20)
		Me.cboCOMPort.Name = "cboCOMPort"
		Me.cboCOMPort.Size = New System.Drawing.Size(352, 21)
		Me.cboCOMPort.TabIndex = 0
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.cboCOMPort)
		Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(368, 48)
		Me.GroupBox1.TabIndex = 0
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "VELDANIA2000A COM Port"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.cboPowerOnMechanism)
		Me.GroupBox2.Controls.Add(Me.Label2)
		Me.GroupBox2.Controls.Add(Me.chkRemotePowerOnEnabled)
		Me.GroupBox2.Controls.Add(Me.Label1)
		Me.GroupBox2.Location = New System.Drawing.Point(4, 56)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(368, 72)
		Me.GroupBox2.TabIndex = 1
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Remote Power On"
		'
		'cboPowerOnMechanism
		'
		Me.cboPowerOnMechanism.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboPowerOnMechanism.FormattingEnabled = True
		Me.cboPowerOnMechanism.Location = New System.Drawing.Point(152, 44)
		Me.cboPowerOnMechanism.Name = "cboPowerOnMechanism"
		Me.cboPowerOnMechanism.Size = New System.Drawing.Size(208, 21)
		Me.cboPowerOnMechanism.TabIndex = 1
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(12, 48)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(111, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Power On Mechanism"
		'
		'chkRemotePowerOnEnabled
		'
		Me.chkRemotePowerOnEnabled.AutoSize = True
		Me.chkRemotePowerOnEnabled.Location = New System.Drawing.Point(152, 24)
		Me.chkRemotePowerOnEnabled.Name = "chkRemotePowerOnEnabled"
		Me.chkRemotePowerOnEnabled.Size = New System.Drawing.Size(15, 14)
		Me.chkRemotePowerOnEnabled.TabIndex = 0
		Me.chkRemotePowerOnEnabled.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(12, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(130, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Enable Remote Power On"
		'
		'chkDetermineOperateMode
		'
		Me.chkDetermineOperateMode.AutoSize = True
		Me.chkDetermineOperateMode.Location = New System.Drawing.Point(172, 64)
		Me.chkDetermineOperateMode.Name = "chkDetermineOperateMode"
		Me.chkDetermineOperateMode.Size = New System.Drawing.Size(15, 14)
		Me.chkDetermineOperateMode.TabIndex = 0
		Me.chkDetermineOperateMode.UseVisualStyleBackColor = True
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(12, 64)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(126, 13)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "Determine Operate Mode"
		'
		'Label4
		'
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.Location = New System.Drawing.Point(12, 24)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(348, 32)
		Me.Label4.TabIndex = 7
		Me.Label4.Text = "Use of this option may cause the Amplifier to switch between operate and standby " & _
			"modes, it will be left in the same mode that it started in"
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.Label9)
		Me.GroupBox3.Controls.Add(Me.chkShowControlPanelOnStartup)
		Me.GroupBox3.Controls.Add(Me.Label4)
		Me.GroupBox3.Controls.Add(Me.Label3)
		Me.GroupBox3.Controls.Add(Me.chkDetermineOperateMode)
		Me.GroupBox3.Location = New System.Drawing.Point(4, 132)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(368, 116)
		Me.GroupBox3.TabIndex = 2
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Configuration"
		'
		'Label9
		'
		Me.Label9.AutoSize = True
		Me.Label9.Location = New System.Drawing.Point(12, 84)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(152, 13)
		Me.Label9.TabIndex = 9
		Me.Label9.Text = "Show Control Panel on Startup"
		'
		'chkShowControlPanelOnStartup
		'
		Me.chkShowControlPanelOnStartup.AutoSize = True
		Me.chkShowControlPanelOnStartup.Location = New System.Drawing.Point(172, 84)
		Me.chkShowControlPanelOnStartup.Name = "chkShowControlPanelOnStartup"
		Me.chkShowControlPanelOnStartup.Size = New System.Drawing.Size(15, 14)
		Me.chkShowControlPanelOnStartup.TabIndex = 1
		Me.chkShowControlPanelOnStartup.UseVisualStyleBackColor = True
		'
		'txtRemoteAddress
		'
		Me.txtRemoteAddress.Enabled = False
		Me.txtRemoteAddress.Location = New System.Drawing.Point(152, 116)
		Me.txtRemoteAddress.Name = "txtRemoteAddress"
		Me.txtRemoteAddress.Size = New System.Drawing.Size(208, 20)
		Me.txtRemoteAddress.TabIndex = 4
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(12, 120)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(85, 13)
		Me.Label5.TabIndex = 4
		Me.Label5.Text = "Remote Address"
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.optRemote)
		Me.GroupBox4.Controls.Add(Me.optLocal)
		Me.GroupBox4.Location = New System.Drawing.Point(4, 252)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(368, 48)
		Me.GroupBox4.TabIndex = 3
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Text = "Connection Method"
		'
		'optRemote
		'
		Me.optRemote.AutoSize = True
		Me.optRemote.Location = New System.Drawing.Point(184, 20)
		Me.optRemote.Name = "optRemote"
		Me.optRemote.Size = New System.Drawing.Size(62, 17)
		Me.optRemote.TabIndex = 1
		Me.optRemote.Text = "Remote"
		Me.optRemote.UseVisualStyleBackColor = True
		'
		'optLocal
		'
		Me.optLocal.AutoSize = True
		Me.optLocal.Checked = True
		Me.optLocal.Location = New System.Drawing.Point(16, 20)
		Me.optLocal.Name = "optLocal"
		Me.optLocal.Size = New System.Drawing.Size(51, 17)
		Me.optLocal.TabIndex = 0
		Me.optLocal.TabStop = True
		Me.optLocal.Text = "Local"
		Me.optLocal.UseVisualStyleBackColor = True
		'
		'Label7
		'
		Me.Label7.AutoSize = True
		Me.Label7.Location = New System.Drawing.Point(12, 96)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(69, 13)
		Me.Label7.TabIndex = 6
		Me.Label7.Text = "Network Port"
		'
		'txtNetworkPort
		'
		Me.txtNetworkPort.Enabled = False
		Me.txtNetworkPort.Location = New System.Drawing.Point(152, 92)
		Me.txtNetworkPort.MaxLength = 12
		Me.txtNetworkPort.Name = "txtNetworkPort"
		Me.txtNetworkPort.Size = New System.Drawing.Size(208, 20)
		Me.txtNetworkPort.TabIndex = 3
		'
		'GroupBox5
		'
		Me.GroupBox5.Controls.Add(Me.Label12)
		Me.GroupBox5.Controls.Add(Me.Label11)
		Me.GroupBox5.Controls.Add(Me.optHTTP)
		Me.GroupBox5.Controls.Add(Me.Label10)
		Me.GroupBox5.Controls.Add(Me.optTCP)
		Me.GroupBox5.Controls.Add(Me.Label8)
		Me.GroupBox5.Controls.Add(Me.chkAllowRemoteConnections)
		Me.GroupBox5.Controls.Add(Me.txtNetworkPort)
		Me.GroupBox5.Controls.Add(Me.Label7)
		Me.GroupBox5.Controls.Add(Me.Label5)
		Me.GroupBox5.Controls.Add(Me.Label6)
		Me.GroupBox5.Controls.Add(Me.txtRemoteAddress)
		Me.GroupBox5.Location = New System.Drawing.Point(376, 4)
		Me.GroupBox5.Name = "GroupBox5"
		Me.GroupBox5.Size = New System.Drawing.Size(368, 192)
		Me.GroupBox5.TabIndex = 4
		Me.GroupBox5.TabStop = False
		Me.GroupBox5.Text = "Remote Connection"
		'
		'Label12
		'
		Me.Label12.AutoSize = True
		Me.Label12.Location = New System.Drawing.Point(216, 68)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(90, 13)
		Me.Label12.TabIndex = 13
		Me.Label12.Text = "(Most compatible)"
		'
		'Label11
		'
		Me.Label11.AutoSize = True
		Me.Label11.Location = New System.Drawing.Point(216, 44)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(96, 13)
		Me.Label11.TabIndex = 12
		Me.Label11.Text = "(Best performance)"
		'
		'optHTTP
		'
		Me.optHTTP.AutoSize = True
		Me.optHTTP.Enabled = False
		Me.optHTTP.Location = New System.Drawing.Point(152, 68)
		Me.optHTTP.Name = "optHTTP"
		Me.optHTTP.Size = New System.Drawing.Size(54, 17)
		Me.optHTTP.TabIndex = 2
		Me.optHTTP.Text = "HTTP"
		Me.optHTTP.UseVisualStyleBackColor = True
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.Location = New System.Drawing.Point(12, 44)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(100, 13)
		Me.Label10.TabIndex = 10
		Me.Label10.Text = "Connection Method"
		'
		'optTCP
		'
		Me.optTCP.AutoSize = True
		Me.optTCP.Checked = True
		Me.optTCP.Enabled = False
		Me.optTCP.Location = New System.Drawing.Point(152, 44)
		Me.optTCP.Name = "optTCP"
		Me.optTCP.Size = New System.Drawing.Size(46, 17)
		Me.optTCP.TabIndex = 1
		Me.optTCP.TabStop = True
		Me.optTCP.Text = "TCP"
		Me.optTCP.UseVisualStyleBackColor = True
		'
		'Label8
		'
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label8.Location = New System.Drawing.Point(12, 140)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(308, 44)
		Me.Label8.TabIndex = 8
		Me.Label8.Text = "The remote address is the computer name, domain name or IP address of the remote " & _
			"server i.e. ""MYSHACKCOMPUTER"" or ""shackserver.mydomain.net"" or ""192.168.1.23"""
		'
		'chkAllowRemoteConnections
		'
		Me.chkAllowRemoteConnections.AutoSize = True
		Me.chkAllowRemoteConnections.Location = New System.Drawing.Point(152, 24)
		Me.chkAllowRemoteConnections.Name = "chkAllowRemoteConnections"
		Me.chkAllowRemoteConnections.Size = New System.Drawing.Size(15, 14)
		Me.chkAllowRemoteConnections.TabIndex = 0
		Me.chkAllowRemoteConnections.UseVisualStyleBackColor = True
		'
		'Label6
		'
		Me.Label6.AutoSize = True
		Me.Label6.Location = New System.Drawing.Point(12, 24)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(134, 13)
		Me.Label6.TabIndex = 2
		Me.Label6.Text = "Allow Remote Connections"
		'
		'GroupBox6
		'
		Me.GroupBox6.Controls.Add(Me.optLogger32Radio2)
		Me.GroupBox6.Controls.Add(Me.Label15)
		Me.GroupBox6.Controls.Add(Me.optLogger32Radio1)
		Me.GroupBox6.Controls.Add(Me.chkLogger32Enabled)
		Me.GroupBox6.Controls.Add(Me.Label19)
		Me.GroupBox6.Location = New System.Drawing.Point(376, 200)
		Me.GroupBox6.Name = "GroupBox6"
		Me.GroupBox6.Size = New System.Drawing.Size(368, 100)
		Me.GroupBox6.TabIndex = 5
		Me.GroupBox6.TabStop = False
		Me.GroupBox6.Text = "Logger32 Integration"
		'
		'optLogger32Radio2
		'
		Me.optLogger32Radio2.AutoSize = True
		Me.optLogger32Radio2.Enabled = False
		Me.optLogger32Radio2.Location = New System.Drawing.Point(152, 68)
		Me.optLogger32Radio2.Name = "optLogger32Radio2"
		Me.optLogger32Radio2.Size = New System.Drawing.Size(62, 17)
		Me.optLogger32Radio2.TabIndex = 4
		Me.optLogger32Radio2.Text = "Radio 2"
		Me.optLogger32Radio2.UseVisualStyleBackColor = True
		'
		'Label15
		'
		Me.Label15.AutoSize = True
		Me.Label15.Location = New System.Drawing.Point(12, 44)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(118, 13)
		Me.Label15.TabIndex = 2
		Me.Label15.Text = "Radio Number to Track"
		'
		'optLogger32Radio1
		'
		Me.optLogger32Radio1.AutoSize = True
		Me.optLogger32Radio1.Checked = True
		Me.optLogger32Radio1.Enabled = False
		Me.optLogger32Radio1.Location = New System.Drawing.Point(152, 44)
		Me.optLogger32Radio1.Name = "optLogger32Radio1"
		Me.optLogger32Radio1.Size = New System.Drawing.Size(62, 17)
		Me.optLogger32Radio1.TabIndex = 3
		Me.optLogger32Radio1.TabStop = True
		Me.optLogger32Radio1.Text = "Radio 1"
		Me.optLogger32Radio1.UseVisualStyleBackColor = True
		'
		'chkLogger32Enabled
		'
		Me.chkLogger32Enabled.AutoSize = True
		Me.chkLogger32Enabled.Location = New System.Drawing.Point(152, 24)
		Me.chkLogger32Enabled.Name = "chkLogger32Enabled"
		Me.chkLogger32Enabled.Size = New System.Drawing.Size(15, 14)
		Me.chkLogger32Enabled.TabIndex = 1
		Me.chkLogger32Enabled.UseVisualStyleBackColor = True
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.Location = New System.Drawing.Point(12, 24)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(141, 13)
		Me.Label19.TabIndex = 0
		Me.Label19.Text = "Enable Logger32 Integration"
		'
		'ConfigurationDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(748, 340)
		Me.Controls.Add(Me.GroupBox6)
		Me.Controls.Add(Me.GroupBox5)
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ConfigurationDialog"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "VELDANIA Director Configuration"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me.GroupBox5.ResumeLayout(False)
		Me.GroupBox5.PerformLayout()
		Me.GroupBox6.ResumeLayout(False)
		Me.GroupBox6.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cboCOMPort As System.Windows.Forms.ComboBox
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents cboPowerOnMechanism As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents chkRemotePowerOnEnabled As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents chkDetermineOperateMode As System.Windows.Forms.CheckBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents txtRemoteAddress As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
	Friend WithEvents optRemote As System.Windows.Forms.RadioButton
	Friend WithEvents optLocal As System.Windows.Forms.RadioButton
	Friend WithEvents txtNetworkPort As System.Windows.Forms.TextBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents chkAllowRemoteConnections As System.Windows.Forms.CheckBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents chkShowControlPanelOnStartup As System.Windows.Forms.CheckBox
	Friend WithEvents optHTTP As System.Windows.Forms.RadioButton
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents optTCP As System.Windows.Forms.RadioButton
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
	Friend WithEvents optLogger32Radio2 As System.Windows.Forms.RadioButton
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents optLogger32Radio1 As System.Windows.Forms.RadioButton
	Friend WithEvents chkLogger32Enabled As System.Windows.Forms.CheckBox
	Friend WithEvents Label19 As System.Windows.Forms.Label

End Class
