' Mirrors a device's state in a compact control-panel form and passes the operator's commands to
' the shared state manager taken from the session. Load subscribes to the manager's state and
' power-meter events, sets up four LED-matrix text lines and the two metric submenus, then calls
' RefreshStatus. FormClosed undoes those subscriptions and saves the window position. Each
' StateChanged event leads to RefreshStatus, which moves to the UI thread and copies menu
' enablement, the selected metrics, the display text and the LED states from the manager. Buttons
' and menu items call the matching state-manager method directly, so the form's own state is
' limited to the checked metric items, the window location and two flags.
Imports IxroLix.Configuration
Imports IxroLix.Framework.Hardware
Partial Public Class ControlPanelMini
    ''' <summary>
    ''' Source of every read and command in this form; it is Nothing until Load assigns it and is
    ''' reset to Nothing in FormClosed.
    ''' </summary>
    Private m_StateManager As Framework.Hardware.Remoting.StateManagerRemotableWrapper
    ''' <summary>
    ''' Last location reported by the Move handler and saved on close; it stays the default Point
    ''' (0, 0) until a Move event fires.
    ''' </summary>
    Private m_CurrentLocation As Point
    ''' <summary>
    ''' True only while RefreshStatus is copying state into the controls; MetricAHandler and
    ''' MetricBHandler return at once while it is set.
    ''' </summary>
    Private m_DisableEvents As Boolean = False
    ''' <summary>
    ''' When True, RefreshStatus returns immediately on any thread, so neither the menus, the
    ''' display nor the LEDs are updated.
    ''' </summary>
    Private m_DoNotRefresh As Boolean = False
    ''' <summary>
    ''' Item indices returned by MatrixControl.AddTextItem in Load; RefreshStatus passes them to
    ''' SetItemText, so each one must stay paired with the line it was created for.
    ''' </summary>
    Private m_DisplayLine1Index As Integer
    Private m_DisplayLine2Index As Integer
    Private m_DisplayLine3Index As Integer
    Private m_DisplayLine4Index As Integer

    Public Sub New()
        InitializeComponent()
        ' Wired here, not through Handles, to keep m_CurrentLocation current so that FormClosed
        ' saves where the window last was.
        AddHandler Me.Move, AddressOf ControlPanelMini_Move
    End Sub

    Private Sub ControlPanelMini_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' If Load never ran there are no subscriptions to detach; otherwise removing them stops
        ' later state-manager events from reaching this closed form.
        If Not m_StateManager Is Nothing Then
            RemoveHandler m_StateManager.StateChanged, AddressOf StateChangedHandler
            RemoveHandler m_StateManager.ForwardPowerLedChanged, AddressOf ForwardPowerLedChangedHandler
            RemoveHandler m_StateManager.ReflectedPowerLedChanged, AddressOf ReflectedPowerLedChangedHandler
            m_StateManager = Nothing
        End If
        ' A ControlPanelLarge instance runs this same handler and saves its position under the
        ' large-panel keys, so the two panel sizes remember separate positions.
        If TypeOf Me Is ControlPanelLarge Then
            SystemConfiguration.Instance.VELDANIAConfiguration.LargeControlPanelLocationX = m_CurrentLocation.X
            SystemConfiguration.Instance.VELDANIAConfiguration.LargeControlPanelLocationY = m_CurrentLocation.Y
        Else
            SystemConfiguration.Instance.VELDANIAConfiguration.MiniControlPanelLocationX = m_CurrentLocation.X
            SystemConfiguration.Instance.VELDANIAConfiguration.MiniControlPanelLocationY = m_CurrentLocation.Y
        End If
        ' Save runs on every close and persists whichever X/Y pair was just assigned.
        SystemConfiguration.Instance.VELDANIAConfiguration.Save()
    End Sub

    Private Sub ControlPanelMini_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        m_CurrentLocation = Location
    End Sub

    Private Sub ControlPanelMini_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Subscriptions must be in place before the first RefreshStatus so that no state change
        ' after this point is missed.
        m_StateManager = Session.GetSession.StateManager
        AddHandler m_StateManager.StateChanged, AddressOf StateChangedHandler
        AddHandler m_StateManager.ForwardPowerLedChanged, AddressOf ForwardPowerLedChangedHandler
        AddHandler m_StateManager.ReflectedPowerLedChanged, AddressOf ReflectedPowerLedChangedHandler

        ' The LED style and the font collection are set before any text item is added, so all four
        ' lines render with them.
        MatrixControl.SetLedStyle(LedStyle.Square)
        MatrixControl.LoadFontCollectionFromResource("IxroLix.LedMatrixSymbolFile.xml")
        ' The lines start from the manager's current text and sit at y = 0, 8, 16 and 24, stacking
        ' four rows eight units apart.
        m_DisplayLine1Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine1, New Point(0, 0), ItemDirection.Right, ItemSpeed.Idle)
        m_DisplayLine2Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine2, New Point(0, 8), ItemDirection.Right, ItemSpeed.Idle)
        m_DisplayLine3Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine3, New Point(0, 16), ItemDirection.Right, ItemSpeed.Idle)
        m_DisplayLine4Index = MatrixControl.AddTextItem(m_StateManager.State.DisplayLine4, New Point(0, 24), ItemDirection.Right, ItemSpeed.Idle)

        ':: POPULATE METRIC SUBMENUS
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Bias", MeasurementMetricType.Bias, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "DC Input", MeasurementMetricType.DCInput, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Drive", MeasurementMetricType.Drive, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Frequency", MeasurementMetricType.Frequency, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Forward Power", MeasurementMetricType.ForwardPower, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Filament Voltage", MeasurementMetricType.FilamentVoltage, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Power Gain", MeasurementMetricType.PowerGain, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "HV", MeasurementMetricType.HV, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "IF Front Tube", MeasurementMetricType.IFFrontTube, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "IF Rear Tube", MeasurementMetricType.IFRearTube, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Grid Current", MeasurementMetricType.GridCurrent, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Plate Current", MeasurementMetricType.PlateCurrent, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Screen Current", MeasurementMetricType.ScreenCurrent, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Mains Voltage", MeasurementMetricType.MainsVoltage, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Plate RF Voltage", MeasurementMetricType.PlateRFVoltage, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Reflected Power", MeasurementMetricType.ReflectedPower, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Screen Voltage", MeasurementMetricType.ScreenVoltage, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Front Tube Temp", MeasurementMetricType.FrontTubeTemp, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "Rear Tube Temp", MeasurementMetricType.RearTubeTemp, AddressOf MetricAHandler)
        AddMetricContextMenuItem(MetricAToolStripMenuItem, "VSWR", MeasurementMetricType.VSWR, AddressOf MetricAHandler)
        ' Bias starts checked so that a selection exists; the RefreshStatus call at the end of
        ' Load then moves the check to the state's MetricA. The "Bias" key works because
        ' AddMetricContextMenuItem sets each item's Name to its text.
        CType(MetricAToolStripMenuItem.DropDownItems.Item("Bias"), ToolStripMenuItem).Checked = True

        ' The B submenu repeats the same twenty entries wired to MetricBHandler, so the selections
        ' for A and B are kept independently.
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Bias", MeasurementMetricType.Bias, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "DC Input", MeasurementMetricType.DCInput, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Drive", MeasurementMetricType.Drive, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Frequency", MeasurementMetricType.Frequency, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Forward Power", MeasurementMetricType.ForwardPower, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Filament Voltage", MeasurementMetricType.FilamentVoltage, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Power Gain", MeasurementMetricType.PowerGain, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "HV", MeasurementMetricType.HV, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "IF Front Tube", MeasurementMetricType.IFFrontTube, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "IF Rear Tube", MeasurementMetricType.IFRearTube, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Grid Current", MeasurementMetricType.GridCurrent, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Plate Current", MeasurementMetricType.PlateCurrent, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Screen Current", MeasurementMetricType.ScreenCurrent, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Mains Voltage", MeasurementMetricType.MainsVoltage, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Plate RF Voltage", MeasurementMetricType.PlateRFVoltage, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Reflected Power", MeasurementMetricType.ReflectedPower, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Screen Voltage", MeasurementMetricType.ScreenVoltage, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Front Tube Temp", MeasurementMetricType.FrontTubeTemp, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "Rear Tube Temp", MeasurementMetricType.RearTubeTemp, AddressOf MetricBHandler)
        AddMetricContextMenuItem(MetricBToolStripMenuItem, "VSWR", MeasurementMetricType.VSWR, AddressOf MetricBHandler)
        CType(MetricBToolStripMenuItem.DropDownItems.Item("Bias"), ToolStripMenuItem).Checked = True

        ' When CanConnect is True and the COM port is already open, this line leaves the Connect
        ' item as it was; the RefreshStatus call below sets it again from UIState.ConnectEnabled
        ' in any case.
        If Not m_StateManager.State.CanConnect Then ConnectToolStripMenuItem.Enabled = False Else If Not m_StateManager.COMPortOpen Then ConnectToolStripMenuItem.Enabled = True
        DisconnectToolStripMenuItem.Enabled = m_StateManager.UIState.DisconnectEnabled
        ' Applies the full current state once, so the form is correct before the first
        ' StateChanged event arrives.
        RefreshStatus()

    End Sub

    ''' <summary>
    ''' Sets both Tag and Name: Tag carries the enum value that the metric handlers and
    ''' StartMeasurement read back, and Name is the string key that SetSelectedMetric and the Load
    ''' code look up. Item(key) returns the first match, so names must be unique within a submenu.
    ''' </summary>
    Private Shared Sub AddMetricContextMenuItem(ByVal Parent As ToolStripMenuItem, ByVal Name As String, ByVal Value As MeasurementMetricType, ByVal Handler As System.EventHandler)
        Dim NewMenuItem As ToolStripMenuItem = DirectCast(Parent.DropDownItems.Add(Name, Nothing, Handler), ToolStripMenuItem)
        NewMenuItem.Tag = Value
        NewMenuItem.Name = Name
    End Sub

    ''' <summary>
    ''' Leaves exactly one item checked when the metric has a case below; for example Metric = VSWR
    ''' unchecks all twenty entries and then checks "VSWR". The loop casts every drop-down entry, so
    ''' each one must be a ToolStripMenuItem.
    ''' </summary>
    Private Shared Sub SetSelectedMetric(ByVal Metric As MeasurementMetricType, ByVal MenuParent As ToolStripMenuItem)
        Dim Item As ToolStripMenuItem

        ':: UNCHECK ALL METRICS IN SUBMENU
        For Each ChildItem As ToolStripMenuItem In MenuParent.DropDownItems
            ChildItem.Checked = False
        Next

        ':: SET ITEM TO BE CHECKED
        Item = Nothing
        ' The case names must match the text passed to AddMetricContextMenuItem exactly; a
        ' mismatch makes Item(key) return Nothing, and the submenu is left with nothing checked.
        Select Case Metric
            Case MeasurementMetricType.Bias
                Item = CType(MenuParent.DropDownItems.Item("Bias"), ToolStripMenuItem)
            Case MeasurementMetricType.DCInput
                Item = CType(MenuParent.DropDownItems.Item("DC Input"), ToolStripMenuItem)
            Case MeasurementMetricType.Drive
                Item = CType(MenuParent.DropDownItems.Item("Drive"), ToolStripMenuItem)
            Case MeasurementMetricType.Frequency
                Item = CType(MenuParent.DropDownItems.Item("Frequency"), ToolStripMenuItem)
            Case MeasurementMetricType.ForwardPower
                Item = CType(MenuParent.DropDownItems.Item("Forward Power"), ToolStripMenuItem)
            Case MeasurementMetricType.FilamentVoltage
                Item = CType(MenuParent.DropDownItems.Item("Filament Voltage"), ToolStripMenuItem)
            Case MeasurementMetricType.PowerGain
                Item = CType(MenuParent.DropDownItems.Item("Power Gain"), ToolStripMenuItem)
            Case MeasurementMetricType.HV
                Item = CType(MenuParent.DropDownItems.Item("HV"), ToolStripMenuItem)
            Case MeasurementMetricType.IFFrontTube
                Item = CType(MenuParent.DropDownItems.Item("IF Front Tube"), ToolStripMenuItem)
            Case MeasurementMetricType.IFRearTube
                Item = CType(MenuParent.DropDownItems.Item("IF Rear Tube"), ToolStripMenuItem)
            Case MeasurementMetricType.GridCurrent
                Item = CType(MenuParent.DropDownItems.Item("Grid Current"), ToolStripMenuItem)
            Case MeasurementMetricType.PlateCurrent
                Item = CType(MenuParent.DropDownItems.Item("Plate Current"), ToolStripMenuItem)
            Case MeasurementMetricType.ScreenCurrent
                Item = CType(MenuParent.DropDownItems.Item("Screen Current"), ToolStripMenuItem)
            Case MeasurementMetricType.MainsVoltage
                Item = CType(MenuParent.DropDownItems.Item("Mains Voltage"), ToolStripMenuItem)
            Case MeasurementMetricType.PlateRFVoltage
                Item = CType(MenuParent.DropDownItems.Item("Plate RF Voltage"), ToolStripMenuItem)
            Case MeasurementMetricType.ReflectedPower
                Item = CType(MenuParent.DropDownItems.Item("Reflected Power"), ToolStripMenuItem)
            Case MeasurementMetricType.ScreenVoltage
                Item = CType(MenuParent.DropDownItems.Item("Screen Voltage"), ToolStripMenuItem)
            Case MeasurementMetricType.FrontTubeTemp
                Item = CType(MenuParent.DropDownItems.Item("Front Tube Temp"), ToolStripMenuItem)
            Case MeasurementMetricType.RearTubeTemp
                Item = CType(MenuParent.DropDownItems.Item("Rear Tube Temp"), ToolStripMenuItem)
            Case MeasurementMetricType.VSWR
                Item = CType(MenuParent.DropDownItems.Item("VSWR"), ToolStripMenuItem)
        End Select
        ' A metric with no case, or one whose name is not found, leaves every item unchecked, and
        ' StartMeasurement then falls back to Bias.
        If Not (Item Is Nothing) Then Item.Checked = True
    End Sub

    ''' <summary>
    ''' Lets RefreshStatus queue itself onto the UI thread through BeginInvoke.
    ''' </summary>
    Private Delegate Sub RefreshStatusDelegate()
    Private Sub RefreshStatus()
        If m_DoNotRefresh Then Return
        ' From a worker thread the call is posted to the UI thread, and EndInvoke blocks the
        ' caller until that run finishes, so the refresh is complete when the event handler
        ' returns.
        If Me.InvokeRequired Then
            Dim d As New RefreshStatusDelegate(AddressOf RefreshStatus)
            Dim WaitHandle As IAsyncResult = Me.BeginInvoke(d, New Object() {})
            Me.EndInvoke(WaitHandle)
            Return
        End If

        ' Set for the whole copy below and cleared only at the end, so the metric handlers ignore
        ' any activity while the checks are being rewritten.
        m_DisableEvents = True

        ':: MENUS
        If Not m_StateManager.State.CanConnect Then ConnectToolStripMenuItem.Enabled = False Else If Not m_StateManager.COMPortOpen Then ConnectToolStripMenuItem.Enabled = True
        ' Reapplies the manager's selected metrics so the submenus reflect selections that were
        ' made elsewhere or rejected by the manager.
        SetSelectedMetric(m_StateManager.State.MetricA, MetricAToolStripMenuItem)
        SetSelectedMetric(m_StateManager.State.MetricB, MetricBToolStripMenuItem)

        ' Each of the ten antenna items takes its enabled state directly from the matching UIState
        ' flag; the click handlers do no checks of their own.
        Me.SelectAntenna0ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna0Enabled
        Me.SelectAntenna1ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna1Enabled
        Me.SelectAntenna2ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna2Enabled
        Me.SelectAntenna3ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna3Enabled
        Me.SelectAntenna4ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna4Enabled
        Me.SelectAntenna5ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna5Enabled
        Me.SelectAntenna6ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna6Enabled
        Me.SelectAntenna7ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna7Enabled
        Me.SelectAntenna8ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna8Enabled
        Me.SelectAntenna9ToolStripMenuItem.Enabled = m_StateManager.UIState.Antenna9Enabled
        ' This assignment comes after the CanConnect check above, so the Connect item's final
        ' enabled state is always UIState.ConnectEnabled.
        Me.ConnectToolStripMenuItem.Enabled = m_StateManager.UIState.ConnectEnabled
        Me.DisconnectToolStripMenuItem.Enabled = m_StateManager.UIState.DisconnectEnabled
        Me.MetricAToolStripMenuItem.Enabled = m_StateManager.UIState.MetricASelectionEnabled
        Me.MetricBToolStripMenuItem.Enabled = m_StateManager.UIState.MetricBSelectionEnabled
        Me.cmdOnOff.Enabled = m_StateManager.UIState.OnOffEnabled
        Me.cmdOperateStandby.Enabled = m_StateManager.UIState.OperateStandbyEnabled
        Me.StartMeasurementToolStripMenuItem.Enabled = m_StateManager.UIState.StartMeasuringEnabled
        Me.StopMeasurementToolStripMenuItem.Enabled = m_StateManager.UIState.StopMeasuringEnabled

        ':: FRONT PANEL INDICATORS AND DISPLAY

        MatrixControl.SetItemText(m_DisplayLine1Index, m_StateManager.State.DisplayLine1)
        MatrixControl.SetItemText(m_DisplayLine2Index, m_StateManager.State.DisplayLine2)
        MatrixControl.SetItemText(m_DisplayLine3Index, m_StateManager.State.DisplayLine3)
        MatrixControl.SetItemText(m_DisplayLine4Index, m_StateManager.State.DisplayLine4)

        ':: LED BULBS
        ledPower.State = m_StateManager.State.PowerLED
        ledOperate.State = m_StateManager.State.OperateLED
        ledStandby.State = m_StateManager.State.StandbyLED
        ledPlate.State = m_StateManager.State.PlateLED
        ledDrive.State = m_StateManager.State.DriveLED
        ledHeater.State = m_StateManager.State.HeaterLED
        ledProtection.State = m_StateManager.State.ProtectionLED

        ' Cleared again so that later user selections reach the state manager.
        m_DisableEvents = False
    End Sub

    Private Sub cmdOperateStandby_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOperateStandby.Click
        ' A plain forward; whether the command is allowed is governed only by
        ' cmdOperateStandby.Enabled, which RefreshStatus sets.
        m_StateManager.OperateStandby()
    End Sub

    ''' <summary>
    ''' Each antenna handler forwards to its own numbered SelectAntenna method; antenna numbers 0 to
    ''' 9 map one to one onto the menu items.
    ''' </summary>
    Private Sub SelectAntenna0ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna0ToolStripMenuItem.Click
        m_StateManager.SelectAntenna0()
    End Sub

    Private Sub SelectAntenna1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna1ToolStripMenuItem.Click
        m_StateManager.SelectAntenna1()
    End Sub

    Private Sub SelectAntenna2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna2ToolStripMenuItem.Click
        m_StateManager.SelectAntenna2()
    End Sub

    Private Sub SelectAntenna3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna3ToolStripMenuItem.Click
        m_StateManager.SelectAntenna3()
    End Sub

    Private Sub SelectAntenna4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna4ToolStripMenuItem.Click
        m_StateManager.SelectAntenna4()
    End Sub

    Private Sub SelectAntenna5ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna5ToolStripMenuItem.Click
        m_StateManager.SelectAntenna5()
    End Sub

    Private Sub SelectAntenna6ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna6ToolStripMenuItem.Click
        m_StateManager.SelectAntenna6()
    End Sub

    Private Sub SelectAntenna7ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna7ToolStripMenuItem.Click
        m_StateManager.SelectAntenna7()
    End Sub

    Private Sub SelectAntenna8ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna8ToolStripMenuItem.Click
        m_StateManager.SelectAntenna8()
    End Sub

    Private Sub SelectAntenna9ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAntenna9ToolStripMenuItem.Click
        m_StateManager.SelectAntenna9()
    End Sub

    Private Sub cmdOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOnOff.Click
        ' Power-off always asks for confirmation. A PowerState that is neither Connected nor
        ' PoweredOff leaves the click with no effect.
        If m_StateManager.State.PowerState = PowerState.Connected Then
            ' Only a Yes answer sends OnOff; No closes the prompt and sends nothing.
            If MsgBox("Are you sure you want to turn off the VELDANIA2000A?", MsgBoxStyle.YesNo, "Turn Off VELDANIA2000A") = MsgBoxResult.Yes Then
                m_StateManager.OnOff()
            End If
        ElseIf m_StateManager.State.PowerState = PowerState.PoweredOff Then
            ' When remote power-on is not supported, the click does nothing and shows no message.
            If m_StateManager.SupportsRemotePowerOn Then
                If MsgBox("Would you like to remotely turn on the VELDANIA2000A?", MsgBoxStyle.YesNo, "Turn On VELDANIA2000A") = MsgBoxResult.Yes Then
                    m_StateManager.OnOff()
                End If
            End If
        End If
    End Sub

    Private Sub ForwardPowerLedChangedHandler(ByVal sender As Object, ByVal e As PowerLedEventArgs)
        ' The readings come on the state manager's threads, so the meters are set on the UI thread.
        If Me.InvokeRequired Then
            ' Invoke is synchronous, so the thread raising the event waits until the meter level
            ' has been set on the UI thread.
            Me.Invoke(New EventHandler(Of PowerLedEventArgs)(AddressOf ForwardPowerLedChangedHandler), sender, e)
            Return
        End If
        meterForwardPower.Level = e.Level
    End Sub

    Private Sub ReflectedPowerLedChangedHandler(ByVal sender As Object, ByVal e As PowerLedEventArgs)
        ' Same pattern as the forward meter: re-enter on the UI thread through Invoke, then set
        ' the level.
        If Me.InvokeRequired Then
            Me.Invoke(New EventHandler(Of PowerLedEventArgs)(AddressOf ReflectedPowerLedChangedHandler), sender, e)
            Return
        End If
        meterReflectedPower.Level = e.Level
    End Sub

    Private Sub StateChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' RefreshStatus does its own thread check, so this handler can be raised from any thread.
        RefreshStatus()
    End Sub

    Private Sub cmdCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCommand.Click
        ' Opens the command menu at offset (20, 20) from the button's top-left corner rather than
        ' at the mouse position.
        ContextMenuStrip1.Show(cmdCommand, 20, 20)
    End Sub

    Private Sub StartMeasurementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartMeasurementToolStripMenuItem.Click
        ' Reads the selection from the menu checks, not from the manager's state. If nothing is
        ' checked, Bias is used; if several items were checked, the last one in menu order wins.
        ' For example, a check on "VSWR" alone in A and none in B sends VSWR and Bias.
        Dim ItemA As ToolStripMenuItem
        Dim ItemB As ToolStripMenuItem
        Dim MetricA As MeasurementMetricType = MeasurementMetricType.Bias
        Dim MetricB As MeasurementMetricType = MeasurementMetricType.Bias

        For Each ItemA In MetricAToolStripMenuItem.DropDownItems
            If ItemA.Checked Then MetricA = CType(ItemA.Tag, MeasurementMetricType)
        Next
        For Each ItemB In MetricBToolStripMenuItem.DropDownItems
            If ItemB.Checked Then MetricB = CType(ItemB.Tag, MeasurementMetricType)
        Next

        m_StateManager.StartMeasuring(MetricA, MetricB)
    End Sub

    Private Sub MetricAHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Ignores clicks while RefreshStatus is updating the controls.
        If m_DisableEvents Then Return
        Dim Metric As MeasurementMetricType = CType(CType(sender, ToolStripMenuItem).Tag, MeasurementMetricType)
        SetSelectedMetric(Metric, MetricAToolStripMenuItem)
        ' The check is moved locally before the manager is told, so the menu shows the choice even
        ' before the next refresh reapplies State.MetricA.
        m_StateManager.SetMetricA(Metric)
    End Sub

    Private Sub MetricBHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_DisableEvents Then Return
        Dim Metric As MeasurementMetricType = CType(CType(sender, ToolStripMenuItem).Tag, MeasurementMetricType)
        SetSelectedMetric(Metric, MetricBToolStripMenuItem)
        ' Same order as MetricAHandler: update the B submenu checks first, then send the choice to
        ' the manager.
        m_StateManager.SetMetricB(Metric)
    End Sub

    Private Sub StopMeasurementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopMeasurementToolStripMenuItem.Click
        ' Availability is governed only by StopMeasurementToolStripMenuItem.Enabled, which
        ' RefreshStatus sets from UIState.
        m_StateManager.StopMeasuring()
    End Sub

    Private Sub ConnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectToolStripMenuItem.Click
        ' No local checks; the item's enabled state, set in Load and RefreshStatus, is the only
        ' guard.
        m_StateManager.Connect()
    End Sub

    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisconnectToolStripMenuItem.Click
        ' Forwards directly; the enabled state comes from UIState.DisconnectEnabled in Load and
        ' RefreshStatus.
        m_StateManager.Disconnect()
    End Sub

End Class
