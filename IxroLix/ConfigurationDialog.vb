' Lets the user edit the VELDANIA section of the shared SystemConfiguration singleton. The
' constructor fills the COM port and power-on lists, and the Load handler copies the stored values
' into the controls. The OK button runs SaveConfiguration, which checks the input, writes the
' values back and saves. When the user or LoadConfiguration changes any of the mode options or
' check boxes that UpdateEnabledItems reads, it runs again, so the enabled controls follow the
' local or remote mode. The power-on texts are matched by exact string when filling, loading and
' saving, so all three must stay in step.
Imports IxroLix.Configuration
Imports IxroLix.Framework.RS232

Public Class ConfigurationDialog

	Public Sub New()

		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

		' load up the serial ports
		Dim comlist() As String = RS232Port.GetPortNames
		' Keys are the numeric part of each name, so the list sorts by number rather than by text:
		' "COM10", "COM2" and "COM1" come out as COM1, COM2, COM10.
		Dim ports As New SortedList(Of Integer, String)
		For Each Port As String In comlist

			' Removes "COM" anywhere in the name and is case-sensitive; a bare "COM" leaves an
			' empty string and is skipped.
			Dim PortPart As String = Port.Replace("COM", "").Trim
			If PortPart = "" Then Continue For

			' is this a valid port
			If Not IsNumeric(PortPart) Then Continue For

			Dim PortNumber As Integer = CInt(PortPart)

			' The first name for a given number is kept, and a later name giving the same number,
			' such as a second "COM3", is dropped.
			If Not ports.ContainsKey(PortNumber) Then
				ports.Add(PortNumber, Port)
			End If
		Next

		' BeginUpdate and EndUpdate keep the combo from repainting after each added item.
		cboCOMPort.BeginUpdate()
		For Each Port As KeyValuePair(Of Integer, String) In ports
			cboCOMPort.Items.Add(Port.Value)
		Next
		cboCOMPort.EndUpdate()

		cboPowerOnMechanism.BeginUpdate()
		cboPowerOnMechanism.Items.Add("DTR ON")
		cboPowerOnMechanism.Items.Add("RTS ON")
		cboPowerOnMechanism.Items.Add("DTR & RTS ON")
		cboPowerOnMechanism.EndUpdate()

	End Sub

	''' <summary>
	''' Runs after the constructor, so both combo lists are already filled when LoadConfiguration
	''' selects items from them.
	''' </summary>
	Private Sub ConfigurationDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		LoadConfiguration()

	End Sub

	Private Sub LoadConfiguration()

		' VELDANIA Config

		cboCOMPort.SelectedItem = SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort
		' These texts must match the ones added in the constructor exactly. Any other value leaves
		' nothing selected.
		Select Case SystemConfiguration.Instance.VELDANIAConfiguration.RemotePowerOnMechanism
			Case Framework.Hardware.RemotePowerOnSystem.DTR
				cboPowerOnMechanism.SelectedItem = "DTR ON"
			Case Framework.Hardware.RemotePowerOnSystem.RTS
				cboPowerOnMechanism.SelectedItem = "RTS ON"
			Case Framework.Hardware.RemotePowerOnSystem.RTSandDTR
				cboPowerOnMechanism.SelectedItem = "DTR & RTS ON"
		End Select
		chkRemotePowerOnEnabled.Checked = SystemConfiguration.Instance.VELDANIAConfiguration.SupportsRemotePowerOn
		chkDetermineOperateMode.Checked = SystemConfiguration.Instance.VELDANIAConfiguration.DetermineOperateModeOnConnection

		' remote connection config
		txtNetworkPort.Text = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort.ToString
		txtRemoteAddress.Text = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionAddress

		chkAllowRemoteConnections.Checked = SystemConfiguration.Instance.VELDANIAConfiguration.AllowRemoteConnections

		'Local config
		chkShowControlPanelOnStartup.Checked = SystemConfiguration.Instance.VELDANIAConfiguration.ShowControlPanelOnStartup

		' Any stored method other than "TCP" or "HTTP", including an empty one, is shown as TCP.
		Select Case SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod
			Case "TCP"
				optTCP.Checked = True
			Case "HTTP"
				optHTTP.Checked = True
			Case Else
				optTCP.Checked = True
		End Select
		' Checking a mode option raises its CheckedChanged handler when the value changes, and
		' that handler calls UpdateEnabledItems to set the enabled controls.
		If SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then
			optRemote.Checked = True
		Else
			optLocal.Checked = True
		End If

		' Logger32 config
		chkLogger32Enabled.Checked = SystemConfiguration.Instance.VELDANIAConfiguration.Logger32InterfaceEnabled
		' Only 2 selects radio 2; 0, 1 or any other stored number loads as radio 1 and is saved
		' back as 1.
		If SystemConfiguration.Instance.VELDANIAConfiguration.Logger32RadioNumber = 2 Then
			optLogger32Radio2.Checked = True
		Else
			optLogger32Radio1.Checked = True
		End If

	End Sub

	''' <summary>
	''' Shows a warning and returns False on invalid input, so the caller keeps the dialog open.
	''' Values assigned before the failing check remain on the shared instance, but Save is reached
	''' only after every check passes.
	''' </summary>
	Private Function SaveConfiguration() As Boolean

		Dim Port As Integer
		' A disabled port box is not parsed, so the stored port is kept; for example, in local
		' mode with incoming connections off, the text "abc" raises no warning.
		If txtNetworkPort.Enabled Then
			If Not (Integer.TryParse(txtNetworkPort.Text, Port)) Then
				MsgBox("You must enter a numeric value for the Remote Port", MsgBoxStyle.Exclamation, "Warning")
				Return False
			Else
				SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort = Port
			End If
		End If

		If optRemote.Checked Then

			' Only blank or whitespace text is rejected; the untrimmed text is what gets stored.
			If txtRemoteAddress.Text.Trim = "" Then
				MsgBox("You must enter a remote address", MsgBoxStyle.Exclamation, "Warning")
				Return False
			Else
				SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionAddress = txtRemoteAddress.Text
				SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection = True
			End If

		Else

			SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection = False

		End If

		' With no selection an empty port name is stored rather than the previous one being kept.
		If cboCOMPort.SelectedItem Is Nothing OrElse String.IsNullOrEmpty(cboCOMPort.SelectedItem.ToString) Then
			SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort = ""
		Else
			SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort = cboCOMPort.SelectedItem.ToString
		End If
		SystemConfiguration.Instance.VELDANIAConfiguration.SupportsRemotePowerOn = chkRemotePowerOnEnabled.Checked

		' The mechanism is only stored while remote power on is checked and a mechanism is selected.
		' Otherwise the previous mechanism is kept.
		If chkRemotePowerOnEnabled.Checked AndAlso cboPowerOnMechanism.SelectedItem IsNot Nothing Then
			Dim selecteditem As String = cboPowerOnMechanism.SelectedItem.ToString
			Select Case selecteditem
				Case "DTR ON"
					SystemConfiguration.Instance.VELDANIAConfiguration.RemotePowerOnMechanism = Framework.Hardware.RemotePowerOnSystem.DTR
				Case "RTS ON"
					SystemConfiguration.Instance.VELDANIAConfiguration.RemotePowerOnMechanism = Framework.Hardware.RemotePowerOnSystem.RTS
				Case "DTR & RTS ON"
					SystemConfiguration.Instance.VELDANIAConfiguration.RemotePowerOnMechanism = Framework.Hardware.RemotePowerOnSystem.RTSandDTR
			End Select
		End If

		' If neither option is checked, the stored method is left unchanged.
		If optTCP.Checked Then
			SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod = "TCP"
		ElseIf optHTTP.Checked Then
			SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod = "HTTP"
		End If

		SystemConfiguration.Instance.VELDANIAConfiguration.DetermineOperateModeOnConnection = chkDetermineOperateMode.Checked
		SystemConfiguration.Instance.VELDANIAConfiguration.AllowRemoteConnections = chkAllowRemoteConnections.Checked
		SystemConfiguration.Instance.VELDANIAConfiguration.ShowControlPanelOnStartup = chkShowControlPanelOnStartup.Checked

		SystemConfiguration.Instance.VELDANIAConfiguration.Logger32InterfaceEnabled = chkLogger32Enabled.Checked
		If optLogger32Radio2.Checked Then
			SystemConfiguration.Instance.VELDANIAConfiguration.Logger32RadioNumber = 2
		Else
			SystemConfiguration.Instance.VELDANIAConfiguration.Logger32RadioNumber = 1
		End If

		SystemConfiguration.Instance.Save()
		Return True

	End Function

	''' <summary>
	''' Sets which controls are editable from the mode options and check boxes. The second block
	''' runs after the mode block, so its settings for optTCP, optHTTP and txtNetworkPort take
	''' precedence.
	''' </summary>
	Private Sub UpdateEnabledItems()

		If optLocal.Checked Then

			' local connection
			txtRemoteAddress.Enabled = False

			cboCOMPort.Enabled = True
			chkRemotePowerOnEnabled.Enabled = True
			cboPowerOnMechanism.Enabled = True
			chkAllowRemoteConnections.Enabled = True
			chkDetermineOperateMode.Enabled = True
			optTCP.Enabled = False
			optHTTP.Enabled = False

		Else

			' remote connection
			txtRemoteAddress.Enabled = True

			cboCOMPort.Enabled = False
			chkRemotePowerOnEnabled.Enabled = False
			cboPowerOnMechanism.Enabled = False
			chkAllowRemoteConnections.Enabled = False
			chkDetermineOperateMode.Enabled = False
			optTCP.Enabled = True
			optHTTP.Enabled = False

		End If

		' Example: local mode with incoming connections allowed enables the port box and TCP,
		' while local mode without them disables both, and SaveConfiguration then skips the port.
		If chkAllowRemoteConnections.Checked Or optRemote.Checked Then
			optTCP.Enabled = True
			optHTTP.Enabled = False
			txtNetworkPort.Enabled = True
		Else
			optTCP.Enabled = False
			optHTTP.Enabled = False
			txtNetworkPort.Enabled = False
		End If

		If chkLogger32Enabled.Checked Then
			optLogger32Radio1.Enabled = True
			optLogger32Radio2.Enabled = True
		Else
			optLogger32Radio1.Enabled = False
			optLogger32Radio2.Enabled = False
		End If

	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

		' Setting DialogResult on a modally shown form closes it; nothing is written to the
		' configuration.
		DialogResult = DialogResult.Cancel

	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

		' Without a True result DialogResult stays unset and the dialog remains open for
		' correction.
		If SaveConfiguration() Then
			DialogResult = DialogResult.OK
		End If

	End Sub

	Private Sub chkRemotePowerOnEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemotePowerOnEnabled.CheckedChanged

		' UpdateEnabledItems also sets the mechanism combo's Enabled, so whichever of the two runs
		' last decides it.
		If chkRemotePowerOnEnabled.Checked Then
			cboPowerOnMechanism.Enabled = True
		Else
			cboPowerOnMechanism.Enabled = False
		End If

	End Sub

	Private Sub optRemote_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRemote.CheckedChanged

		UpdateEnabledItems()

	End Sub

	Private Sub optLocal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLocal.CheckedChanged

		UpdateEnabledItems()

	End Sub

	Private Sub chkAllowRemoteConnections_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowRemoteConnections.CheckedChanged

		UpdateEnabledItems()

	End Sub

	Private Sub chkLogger32Enabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLogger32Enabled.CheckedChanged

		UpdateEnabledItems()

	End Sub

End Class
