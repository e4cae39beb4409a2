''' <summary>
''' Mirrors a remote hardware state manager in a small window of LED-matrix text, status LEDs, power
''' meters and a context menu, and sends the operator's button and menu choices back to it as
''' commands. Load takes the state manager from the current session, subscribes to its three change
''' events, fills the matrix with four text rows and both metric submenus, then calls RefreshStatus
''' once. After that, StateChanged drives RefreshStatus, which copies the enable flags, metric
''' choices, display lines and LED states from the manager onto the controls, while the two power
''' events set the meters directly. FormClosed drops the subscriptions and saves the window position
''' to the system configuration. The shared m_DisableEvents flag keeps the metric handlers quiet
''' while RefreshStatus rewrites the menus.
''' </summary>
Public Class ControlPanelMini

    ''' <summary>
    ''' Source of all displayed state and target of every command. It is set in Load and cleared in
    ''' FormClosed, so the handlers below assume Load has already run.
    ''' </summary>
    Private m_StateManager As Framework.Hardware.Remoting.StateManagerRemotableWrapper
    ''' <summary>
    ''' Window position that FormClosed saves to configuration as the mini control panel's X and Y.
    ''' </summary>
    Private m_CurrentLocation As Point

    ''' <summary>
    ''' True only while RefreshStatus is copying state onto the controls. MetricAHandler and
    ''' MetricBHandler return at once while it is set, so a refresh cannot send a metric choice back
    ''' to the state manager.
    ''' </summary>
    Private m_DisableEvents As Boolean = False
    ''' <summary>
    ''' When True, RefreshStatus returns before touching any control.
    ''' </summary>
    Private m_DoNotRefresh As Boolean = False

    ''' <summary>
    ''' Item handles returned by MatrixControl.AddTextItem in Load, one per display row.
    ''' RefreshStatus passes them to SetItemText to replace each row's text in place.
    ''' </summary>
    Private m_DisplayLine1Index As Integer
    Private m_DisplayLine2Index As Integer
    Private m_DisplayLine3Index As Integer
    Private m_DisplayLine4Index As Integer

    ''' <summary>
    ''' Lets RefreshStatus queue a call to itself onto the UI thread when it is reached from another
    ''' thread.
    ''' </summary>
    Private Delegate Sub RefreshStatusDelegate()

    Public Sub New()
        InitializeComponent()
        ' Move events are routed to ControlPanelMini_Move. m_CurrentLocation is the value FormClosed
        ' writes back to configuration.
        AddHandler Me.Move, AddressOf ControlPanelMini_Move
    End Sub

    ''' <summary>
    ''' Unsubscribing here stops the state manager from calling into this form's handlers after it
    ''' has closed, where they would reach disposed controls. The Nothing check keeps a second
    ''' close, or a close before Load, from failing. The location is saved in any case.
    ''' </summary>
    Private Sub ControlPanelMini_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If m_StateManager Is Nothing = False Then
            RemoveHandler m_StateManager.StateChanged, AddressOf StateChangedHandler
            RemoveHandler m_StateManager.ForwardPowerLedChanged, AddressOf ForwardPowerLedChangedHandler
            RemoveHandler m_StateManager.ReflectedPowerLedChanged, AddressOf ReflectedPowerLedChangedHandler
            m_StateManager = Nothing
        End If

        Configuration.SystemConfiguration.Instance.VELDANIAConfiguration.MiniControlPanelLocationX = m_CurrentLocation.X
        Configuration.SystemConfiguration.Instance.VELDANIAConfiguration.MiniControlPanelLocationY = m_CurrentLocation.Y
        Configuration.SystemConfiguration.Instance.VELDANIAConfiguration.Save()
    End Sub


    Private Sub ControlPanelMini_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The state manager comes from the current session rather than being created here, so it
        ' can outlive this window. The events are hooked before the matrix and menus are built
        ' below.
        m_StateManager = Session.GetSession().StateManager
        AddHandler m_StateManager.StateChanged, AddressOf StateChangedHandler
        AddHandler m_StateManager.ForwardPowerLedChanged, AddressOf ForwardPowerLedChangedHandler
        AddHandler m_StateManager.ReflectedPowerLedChanged, AddressOf ReflectedPowerLedChangedHandler


       
        ' The four rows start at y = 0, 8, 16 and 24, so each text row is eight matrix pixels
        ' below the one before it. Each starts with the manager's current line text and is saved
        ' by index for later updates.
        MatrixControl.SetLedStyle(LedStyle.Square)
        MatrixControl.LoadFontCollectionFromResource("IxroLix.LedMatrixSymbolFile.xml")
        m_DisplayLine1Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine1, New Point(0, 0), ItemDirection.Right, ItemSpeed.Idle)
        m_DisplayLine2Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine2, New Point(0, 8), ItemDirection.Right, ItemSpeed.Idle)
        m_DisplayLine3Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine3, New Point(0, 16), ItemDirection.Right, ItemSpeed.Idle)
        m_DisplayLine4Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine4, New Point(0, 24), ItemDirection.Right, ItemSpeed.Idle)


        ' Each call adds one submenu entry whose Name is its caption and whose Tag is the metric
        ' enum. SetSelectedMetric looks entries up by that Name, and StartMeasurement and the
        ' metric handlers read the Tag, so a caption changed here must also be changed in
        ' SetSelectedMetric.
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Bias", Framework.Hardware.MeasurementMetricType.[BIAS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "DC Input", Framework.Hardware.MeasurementMetricType.[DC_INPUT], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Drive", Framework.Hardware.MeasurementMetricType.[DRIVE], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Frequency", Framework.Hardware.MeasurementMetricType.[FREQUENCY], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Forward Power", Framework.Hardware.MeasurementMetricType.[FWRD_POWER], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Filament Voltage", Framework.Hardware.MeasurementMetricType.[HTR_VOLTS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Power Gain", Framework.Hardware.MeasurementMetricType.[PWR_GAIN], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "HV", Framework.Hardware.MeasurementMetricType.[HV], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "IF Front Tube", Framework.Hardware.MeasurementMetricType.[IF_FRONT_TUBE], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "IF Rear Tube", Framework.Hardware.MeasurementMetricType.[IF_REAR_TUBE], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Grid Current", Framework.Hardware.MeasurementMetricType.[GRID_AMPS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Plate Current", Framework.Hardware.MeasurementMetricType.[PLATE_AMPS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Screen Current", Framework.Hardware.MeasurementMetricType.[SCREEN_AMPS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Mains Voltage", Framework.Hardware.MeasurementMetricType.[AC_VOLTS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Plate RF Voltage", Framework.Hardware.MeasurementMetricType.[PLATE_RF_VOLTS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Reflected Power", Framework.Hardware.MeasurementMetricType.[RFLT_POWER], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Screen Voltage", Framework.Hardware.MeasurementMetricType.[SCREEN_VOLTS], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Front Tube Temp", Framework.Hardware.MeasurementMetricType.[TEMP_1], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Rear Tube Temp", Framework.Hardware.MeasurementMetricType.[TEMP_2], AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "VSWR", Framework.Hardware.MeasurementMetricType.[VSWR], AddressOf MetricAHandler)

        ' "Bias" is the starting check mark. The RefreshStatus call at the end of Load replaces it
        ' with the manager's current MetricA.
        DirectCast(MetricAToolStripMenuItem.DropDownItems.Item("Bias"), ToolStripMenuItem).Checked = True

        ' Second submenu built from the same caption and enum pairs, but wired to MetricBHandler
        ' so a click updates metric B.
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Bias", Framework.Hardware.MeasurementMetricType.[BIAS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "DC Input", Framework.Hardware.MeasurementMetricType.[DC_INPUT], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Drive", Framework.Hardware.MeasurementMetricType.[DRIVE], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Frequency", Framework.Hardware.MeasurementMetricType.[FREQUENCY], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Forward Power", Framework.Hardware.MeasurementMetricType.[FWRD_POWER], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Filament Voltage", Framework.Hardware.MeasurementMetricType.[HTR_VOLTS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Power Gain", Framework.Hardware.MeasurementMetricType.[PWR_GAIN], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "HV", Framework.Hardware.MeasurementMetricType.[HV], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "IF Front Tube", Framework.Hardware.MeasurementMetricType.[IF_FRONT_TUBE], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "IF Rear Tube", Framework.Hardware.MeasurementMetricType.[IF_REAR_TUBE], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Grid Current", Framework.Hardware.MeasurementMetricType.[GRID_AMPS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Plate Current", Framework.Hardware.MeasurementMetricType.[PLATE_AMPS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Screen Current", Framework.Hardware.MeasurementMetricType.[SCREEN_AMPS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Mains Voltage", Framework.Hardware.MeasurementMetricType.[AC_VOLTS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Plate RF Voltage", Framework.Hardware.MeasurementMetricType.[PLATE_RF_VOLTS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Reflected Power", Framework.Hardware.MeasurementMetricType.[RFLT_POWER], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Screen Voltage", Framework.Hardware.MeasurementMetricType.[SCREEN_VOLTS], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Front Tube Temp", Framework.Hardware.MeasurementMetricType.[TEMP_1], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Rear Tube Temp", Framework.Hardware.MeasurementMetricType.[TEMP_2], AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "VSWR", Framework.Hardware.MeasurementMetricType.[VSWR], AddressOf MetricBHandler)

        DirectCast(MetricBToolStripMenuItem.DropDownItems.Item("Bias"), ToolStripMenuItem).Checked = True

        ' Connect is disabled when the state forbids connecting, enabled when connecting is
        ' allowed and the port is closed, and otherwise left as it was. RefreshStatus then sets it
        ' again from UIState.ConnectEnabled.
        If m_StateManager.State.CanConnect = False Then
            ConnectToolStripMenuItem.Enabled = False
        ElseIf m_StateManager.COMPortOpen = False Then
            ConnectToolStripMenuItem.Enabled = True
        End If

        DisconnectToolStripMenuItem.Enabled = m_StateManager.UIState.DisconnectEnabled

        RefreshStatus()

    End Sub

    ''' <summary>
    ''' Add(text, image, onClick) creates the ToolStripMenuItem, which the DirectCast relies on.
    ''' Setting Name makes the caption usable as a key in DropDownItems.Item.
    ''' </summary>
    Private Shared Sub AddMetricContextMenuItem(ByVal Parent As ToolStripMenuItem, ByVal Name As String, ByVal Value As Framework.Hardware.MeasurementMetricType, ByVal Handler As System.EventHandler)
        Dim Item As ToolStripMenuItem
        Item = DirectCast(Parent.DropDownItems.Add(Name, Nothing, Handler), ToolStripMenuItem)
        Item.Tag = Value
        Item.Name = Name

    End Sub

    ''' <summary>
    ''' Clears every check in the submenu, then checks the one entry whose caption matches the
    ''' metric. For example, HTR_VOLTS checks "Filament Voltage" and leaves every other entry
    ''' unchecked. A metric with no Case, or a caption missing from the menu, leaves nothing
    ''' checked, because the key lookup yields Nothing.
    ''' </summary>
    Private Shared Sub SetSelectedMetric(ByVal Metric As Framework.Hardware.MeasurementMetricType, ByVal MenuParent As ToolStripMenuItem)

        For Each Item As ToolStripMenuItem In MenuParent.DropDownItems
            Item.Checked = False
        Next


        Dim SelectedItem As ToolStripMenuItem = Nothing

        Select Case Metric
            Case Framework.Hardware.MeasurementMetricType.[BIAS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Bias"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[DC_INPUT]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("DC Input"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[DRIVE]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Drive"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[FREQUENCY]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Frequency"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[FWRD_POWER]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Forward Power"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[HTR_VOLTS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Filament Voltage"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[PWR_GAIN]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Power Gain"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[HV]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("HV"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[IF_FRONT_TUBE]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("IF Front Tube"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[IF_REAR_TUBE]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("IF Rear Tube"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[GRID_AMPS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Grid Current"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[PLATE_AMPS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Plate Current"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[SCREEN_AMPS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Screen Current"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[AC_VOLTS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Mains Voltage"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[PLATE_RF_VOLTS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Plate RF Voltage"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[RFLT_POWER]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Reflected Power"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[SCREEN_VOLTS]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Screen Voltage"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[TEMP_1]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Front Tube Temp"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[TEMP_2]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("Rear Tube Temp"), ToolStripMenuItem)
            Case Framework.Hardware.MeasurementMetricType.[VSWR]
                SelectedItem = DirectCast(MenuParent.DropDownItems.Item("VSWR"), ToolStripMenuItem)
        End Select

        If SelectedItem Is Nothing = False Then
            SelectedItem.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Can be called from the state manager's thread through StateChangedHandler. In that case it
    ''' queues itself with BeginInvoke and then blocks on EndInvoke, so the caller waits until the
    ''' UI thread has finished the refresh.
    ''' </summary>
    Private Sub RefreshStatus()
        If m_DoNotRefresh = True Then
            Exit Sub
        End If

        If Me.InvokeRequired = True Then
            Dim d As New RefreshStatusDelegate(AddressOf RefreshStatus)
            Dim iar As IAsyncResult = Me.BeginInvoke(d)
            Me.EndInvoke(iar)
            Exit Sub
        End If

        ' Raised before any menu is rewritten and lowered only after the last LED is set, so the
        ' whole copy runs with the metric handlers muted.
        m_DisableEvents = True


        ' Same Connect rule as in Load. The UIState.ConnectEnabled assignment further down runs
        ' later in this method and sets the value the item is left with.
        If m_StateManager.State.CanConnect = False Then
            ConnectToolStripMenuItem.Enabled = False
        ElseIf m_StateManager.COMPortOpen = False Then
            ConnectToolStripMenuItem.Enabled = True
        End If

        ' The check marks follow the manager's stored MetricA and MetricB, so a choice made in
        ' another view also shows here.
        SetSelectedMetric(m_StateManager.State.MetricA, MetricAToolStripMenuItem)
        SetSelectedMetric(m_StateManager.State.MetricB, MetricBToolStripMenuItem)


        SelectAntenna0ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna0Enabled
        SelectAntenna1ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna1Enabled
        SelectAntenna2ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna2Enabled
        SelectAntenna3ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna3Enabled
        SelectAntenna4ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna4Enabled
        SelectAntenna5ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna5Enabled
        SelectAntenna6ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna6Enabled
        SelectAntenna7ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna7Enabled
        SelectAntenna8ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna8Enabled
        SelectAntenna9ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna9Enabled

        ConnectToolStripMenuItem.Enabled = m_StateManager.UIState.ConnectEnabled
        DisconnectToolStripMenuItem.Enabled = m_StateManager.UIState.DisconnectEnabled

        MetricAToolStripMenuItem.Enabled = m_StateManager.UIState.MetricASelectionEnabled
        MetricBToolStripMenuItem.Enabled = m_StateManager.UIState.MetricBSelectionEnabled

        cmdOnOff.Enabled = m_StateManager.UIState.OnOffEnabled
        cmdOperateStandby.Enabled = m_StateManager.UIState.OperateStandbyEnabled
        StartMeasurementToolStripMenuItem.Enabled = m_StateManager.UIState.StartMeasuringEnabled
        StopMeasurementToolStripMenuItem.Enabled = m_StateManager.UIState.StopMeasuringEnabled

        ' Rows are updated by the indexes saved in Load, so the matrix keeps four items instead of
        ' gaining new ones on each refresh.
        MatrixControl.SetItemText(m_DisplayLine1Index, m_StateManager.State.DisplayLine1)
        MatrixControl.SetItemText(m_DisplayLine2Index, m_StateManager.State.DisplayLine2)
        MatrixControl.SetItemText(m_DisplayLine3Index, m_StateManager.State.DisplayLine3)
        MatrixControl.SetItemText(m_DisplayLine4Index, m_StateManager.State.DisplayLine4)

        ledPower.State = m_StateManager.State.PowerLED
        ledOperate.State = m_StateManager.State.OperateLED
        ledStandby.State = m_StateManager.State.StandbyLED
        ledPlate.State = m_StateManager.State.PlateLED
        ledDrive.State = m_StateManager.State.DriveLED
        ledHeater.State = m_StateManager.State.HeaterLED
        ledProtection.State = m_StateManager.State.ProtectionLED

        m_DisableEvents = False

    End Sub

    ''' <summary>
    ''' Button handlers only forward a command. The resulting display and enable changes arrive
    ''' later through StateChanged and RefreshStatus.
    ''' </summary>
    Private Sub cmdOperateStandby_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOperateStandby.Click
        m_StateManager.OperateStandby()
    End Sub

    Private Sub SelectAntenna0ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna0ToolStripMenuItem.Click
        m_StateManager.SelectAntenna0()
    End Sub
    Private Sub SelectAntenna1ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna1ToolStripMenuItem.Click
        m_StateManager.SelectAntenna1()
    End Sub

    Private Sub SelectAntenna2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna2ToolStripMenuItem.Click
        m_StateManager.SelectAntenna2()
    End Sub

    Private Sub SelectAntenna3ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna3ToolStripMenuItem.Click
        m_StateManager.SelectAntenna3()
    End Sub

    Private Sub SelectAntenna4ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna4ToolStripMenuItem.Click
        m_StateManager.SelectAntenna4()
    End Sub

    Private Sub SelectAntenna5ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna5ToolStripMenuItem.Click
        m_StateManager.SelectAntenna5()
    End Sub

    Private Sub SelectAntenna6ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna6ToolStripMenuItem.Click
        m_StateManager.SelectAntenna6()
    End Sub

    Private Sub SelectAntenna7ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna7ToolStripMenuItem.Click
        m_StateManager.SelectAntenna7()
    End Sub

    Private Sub SelectAntenna8ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna8ToolStripMenuItem.Click
        m_StateManager.SelectAntenna8()
    End Sub

    Private Sub SelectAntenna9ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAntenna9ToolStripMenuItem.Click
        m_StateManager.SelectAntenna9()
    End Sub


    ''' <summary>
    ''' Acts only in two power states. When fully on, a confirmed Yes turns the unit off. When only
    ''' the fan runs in standby, a prompt appears only if the manager supports remote power-on, and
    ''' a confirmed Yes turns the unit on. In any other state the click does nothing. Both cases
    ''' send the same OnOff command.
    ''' </summary>
    Private Sub cmdOnOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOnOff.Click
        If m_StateManager.State.PowerState = Framework.Hardware.PowerState.ON_STATE Then
            If MsgBox("Are you sure you want to turn off the VELDANIA2000A?", MsgBoxStyle.YesNo, "Turn Off VELDANIA2000A") = MsgBoxResult.Yes Then
                m_StateManager.OnOff()
            End If
        ElseIf m_StateManager.State.PowerState = Framework.Hardware.PowerState.FAN_IS_RUNNING_BUT_SYSTEM_IS_IN_THE_STANDBY_STATE Then
            If m_StateManager.SupportsRemotePowerOn = True Then
                If MsgBox("Would you like to remotely turn on the VELDANIA2000A?", MsgBoxStyle.YesNo, "Turn On VELDANIA2000A") = MsgBoxResult.Yes Then
                    m_StateManager.OnOff()
                End If
            End If
        End If

    End Sub


    Private Sub ForwardPowerLedChangedHandler(ByVal sender As Object, ByVal e As Framework.Hardware.PowerLedEventArgs)
        ' The readings come on the state manager's threads, so the meters are set on the UI thread.
        If Me.InvokeRequired = True Then
            Me.Invoke(New EventHandler(Of Framework.Hardware.PowerLedEventArgs)(AddressOf ForwardPowerLedChangedHandler), sender, e)
            Return
        End If
        meterForwardPower.Level = e.Level
    End Sub
    ''' <summary>
    ''' Same marshalling as the forward-power handler: Invoke re-enters this method on the UI thread
    ''' and waits for it, and only then is the meter level set.
    ''' </summary>
    Private Sub ReflectedPowerLedChangedHandler(ByVal sender As Object, ByVal e As Framework.Hardware.PowerLedEventArgs)
        If Me.InvokeRequired = True Then
            Me.Invoke(New EventHandler(Of Framework.Hardware.PowerLedEventArgs)(AddressOf ReflectedPowerLedChangedHandler), sender, e)
            Return
        End If
        meterReflectedPower.Level = e.Level
    End Sub

    ''' <summary>
    ''' Runs on whatever thread raises the event. RefreshStatus handles the switch to the UI thread
    ''' itself.
    ''' </summary>
    Private Sub StateChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
        RefreshStatus()
    End Sub

    ''' <summary>
    ''' Opens the command menu at a 20,20 offset inside the button instead of on right-click.
    ''' </summary>
    Private Sub cmdCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCommand.Click
        ContextMenuStrip1.Show(Me.cmdCommand, 20, 20)
    End Sub


    ''' <summary>
    ''' Reads the checked entry's Tag in each submenu. For example, with "Drive" checked under A and
    ''' nothing checked under B, this sends DRIVE and the enum value 0. If more than one entry were
    ''' checked, the last one in menu order would win.
    ''' </summary>
    Private Sub StartMeasurementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartMeasurementToolStripMenuItem.Click
        Dim MetricA As Framework.Hardware.MeasurementMetricType = 0
        Dim MetricB As Framework.Hardware.MeasurementMetricType = 0

        For Each Item As ToolStripMenuItem In MetricAToolStripMenuItem.DropDownItems
            If Item.Checked = True Then
                MetricA = DirectCast(Item.Tag, Framework.Hardware.MeasurementMetricType)
            End If
        Next

        For Each Item As ToolStripMenuItem In MetricBToolStripMenuItem.DropDownItems
            If Item.Checked = True Then
                MetricB = DirectCast(Item.Tag, Framework.Hardware.MeasurementMetricType)
            End If
        Next

        m_StateManager.StartMeasuring(MetricA, MetricB)

    End Sub

    ''' <summary>
    ''' The clicked entry is checked locally at once, then the manager is told. A later StateChanged
    ''' refresh re-checks whatever the manager reports as MetricA.
    ''' </summary>
    Private Sub MetricAHandler(ByVal sender As Object, ByVal e As EventArgs)
        If m_DisableEvents = True Then Exit Sub

        Dim Item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim Metric As Framework.Hardware.MeasurementMetricType = DirectCast(Item.Tag, Framework.Hardware.MeasurementMetricType)

        SetSelectedMetric(Metric, MetricAToolStripMenuItem)

        m_StateManager.SetMetricA(Metric)

    End Sub
    ''' <summary>
    ''' Mirror of MetricAHandler for the B submenu and SetMetricB, with the same mute while
    ''' RefreshStatus runs.
    ''' </summary>
    Private Sub MetricBHandler(ByVal sender As Object, ByVal e As EventArgs)
        If m_DisableEvents = True Then Exit Sub

        Dim Item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim Metric As Framework.Hardware.MeasurementMetricType = DirectCast(Item.Tag, Framework.Hardware.MeasurementMetricType)

        SetSelectedMetric(Metric, MetricBToolStripMenuItem)

        m_StateManager.SetMetricB(Metric)

    End Sub

    Private Sub StopMeasurementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopMeasurementToolStripMenuItem.Click
        m_StateManager.StopMeasuring()
    End Sub

    ''' <summary>
    ''' Only forwards the command. Menu enable states change once the manager raises StateChanged.
    ''' </summary>
    Private Sub ConnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectToolStripMenuItem.Click
        m_StateManager.Connect()
    End Sub

    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisconnectToolStripMenuItem.Click
        m_StateManager.Disconnect()
    End Sub
End Class
