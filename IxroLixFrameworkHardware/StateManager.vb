' Keeps an amplifier's state, and the enabled state of the host's controls, in step with a
' VELDANIA2000Connection. Events from the connection write into an AmplifierState, and most
' handlers then call RefreshStatus. RefreshStatus rebuilds the four 20-character display lines,
' the LEDs and the UIState flags from PowerState, then raises StateChanged. Public methods such as
' Connect, OnOff, OperateStandby and StartMeasuring send commands to the connection and mostly
' leave the resulting state change to the events that come back. The ServiceBehavior attribute
' makes WCF serve every call from one shared instance, so all clients see the same state.
Imports System.ServiceModel

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)> _
Public Class StateManager

    ''' <summary>
    ''' Holds the values the host reads through State. The COMPort setter replaces it with a fresh
    ''' object when it drops a live connection, so CanConnect, the metrics and any error text are
    ''' reset at that point.
    ''' </summary>
    Private m_AmplifierState As New AmplifierState
    ''' <summary>
    ''' Enable flags for the host's controls. Connect, Disconnect and the measuring methods set some
    ''' of them directly, and RefreshStatus overwrites them according to PowerState.
    ''' </summary>
    Private m_UIState As New UIState
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it. It is assigned only in the
    ''' constructor and never replaced.
    ''' </summary>
    Private WithEvents m_Connection As VELDANIA2000Connection
    ''' <summary>
    ''' One-second System.Timers.Timer used only by the operate-mode check. No SynchronizingObject
    ''' is set, so its Elapsed handler runs on a thread-pool thread.
    ''' </summary>
    Private WithEvents m_DetermineOperateModeTimer As New Timers.Timer(1000)

    ''' <summary>
    ''' Set by the constructor and again by DetermineOperateMode, and cleared only when the timer
    ''' fires. While it is true, StandbyModeOn and LEDStatusUpdate record the two _DOM_ flags. Once
    ''' the timer has fired, no later detection starts the check again.
    ''' </summary>
    Private m_DeterminingOperateMode As Boolean
    ''' <summary>
    ''' Both this flag and the standby-LED flag below must be set within the timer's second for the
    ''' check to ask for operate mode.
    ''' </summary>
    Private m_DOM_StandbyMessageReceived As Boolean
    Private m_DOM_StandbyLEDOn As Boolean
    ''' <summary>
    ''' Always stored upper-case, so the setter's comparison ignores case. A blank name means no
    ''' port is set.
    ''' </summary>
    Private m_CurrentCOMPort As String = ""

    ''' <summary>
    ''' While true, RefreshStatus returns at once without raising StateChanged. Only LEDStatusUpdate
    ''' sets it, around its batch of LED writes.
    ''' </summary>
    Private m_DoNotRefresh As Boolean = False
    ''' <summary>
    ''' Decides whether power-off and timeout leave the amplifier in PoweredOff, with the link kept
    ''' open, or disconnect it. It also decides whether OnOff and the PoweredOff screen offer remote
    ''' power-on.
    ''' </summary>
    Private m_SupportsRemotePowerOn As Boolean = False
    Private m_RemotePowerOnMechanism As RemotePowerOnSystem
    ''' <summary>
    ''' True only inside Connect, from its first RefreshStatus until PowerState becomes Connecting.
    ''' Any refresh in that window shows the connecting screen, whatever PowerState holds.
    ''' </summary>
    Private m_Connecting As Boolean = False


    ''' <summary>
    ''' Raised after every refresh that is not suppressed, and directly when a port change drops a
    ''' live connection.
    ''' </summary>
    Public Event StateChanged As EventHandler
    ''' <summary>
    ''' The two LED events pass the connection's own event args on unchanged, with this instance as
    ''' sender. No state is stored for them.
    ''' </summary>
    Public Event ForwardPowerLedChanged As EventHandler(Of PowerLedEventArgs)
    Public Event ReflectedPowerLedChanged As EventHandler(Of PowerLedEventArgs)

    ''' <summary>
    ''' Throws on a null port but accepts a blank one; a blank port only marks the amplifier as
    ''' unable to connect. No connection is opened here, so the host must call Connect.
    ''' </summary>
    Public Sub New(ByVal ComPort As String, ByVal SupportsPowerOn As Boolean, ByVal DeterminingOperateMode As Boolean, ByVal RemotePowerOnMechanism As RemotePowerOnSystem)
        If (ComPort Is Nothing) Then Throw New ArgumentNullException("ComPort")
        m_SupportsRemotePowerOn = SupportsPowerOn
        m_DeterminingOperateMode = DeterminingOperateMode
        m_RemotePowerOnMechanism = RemotePowerOnMechanism

        m_CurrentCOMPort = ComPort.ToUpper

        ' Whitespace-only names count as blank; for example, "  " gives CanConnect False.
        If m_CurrentCOMPort.Trim = "" Then
            m_AmplifierState.CanConnect = False
        Else
            m_AmplifierState.CanConnect = True
        End If

        ' The timeout setting is applied before the first refresh. From then on, the
        ' ConnectionTimeout handler below alone decides what a timeout does to the state.
        m_Connection = New VELDANIA2000Connection
		' V1.0.22 - Do not automatically disconnect on connection timeout. Leave
		' this to the host / Experts.
		m_Connection.DisconnectOnTimeout = False
        ' Builds the initial display and UI flags from whatever PowerState a new AmplifierState
        ' starts with, and raises the first StateChanged.
        RefreshStatus()
    End Sub

    Public ReadOnly Property State() As AmplifierState
        Get
            ' Returns the field itself, so its values move as events arrive. After a port change
            ' drops a connection, a different object is returned.
            Return m_AmplifierState
        End Get
    End Property

    ''' <summary>
    ''' Setting the same port in any case does nothing; for example, "com3" when "COM3" is stored. A
    ''' different port drops an open connection and resets both state objects. It then stores and
    ''' refreshes, and reconnects on the new port only if a link was open and the new name is not
    ''' empty.
    ''' </summary>
    Public Property COMPort() As String
        Get
            Return m_CurrentCOMPort
        End Get
        Set(ByVal value As String)
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            If value.ToUpper <> m_CurrentCOMPort Then
                Dim WasConnected As Boolean = False

                If m_Connection.IsConnected Then
                    ' If the amplifier is connected, disconnect from it
                    ' and set the amplifier state to Disconnected.
                    m_Connection.Disconnect()

                    ' Reset the amplifier state object
                    m_AmplifierState = New AmplifierState
                    m_UIState = New UIState
                    WasConnected = True

                    ' Raised directly because the reset objects have not been refreshed yet.
                    ' Listeners see them before the new port is stored.
                    RaiseEvent StateChanged(Me, New System.EventArgs)
                End If

                m_CurrentCOMPort = value.ToUpper

                If m_CurrentCOMPort.Trim = "" Then
                    m_AmplifierState.CanConnect = False
                Else
                    m_AmplifierState.CanConnect = True
                End If

                ' Refreshing here applies the new CanConnect value to ConnectEnabled when
                ' PowerState is Disconnected, before any reconnect.
                RefreshStatus()

                ' If the amplifier was previously connected and the port is 
                ' not empty, then reconnect to the amplifier on the
                ' new port (otherwise the subsystems state gets out of sync)

                If WasConnected AndAlso m_CurrentCOMPort <> "" Then
                    Connect()
                End If
            End If
        End Set
    End Property

    Public Property SupportsRemotePowerOn() As Boolean
        Get
            ' Read on every power-off, timeout, OnOff call and PoweredOff refresh, so a change
            ' takes effect at the next of these without reconnecting.
            Return m_SupportsRemotePowerOn
        End Get
        Set(ByVal value As Boolean)
            m_SupportsRemotePowerOn = value
        End Set
    End Property

    Public Property RemotePowerOnMechanism() As RemotePowerOnSystem
        Get
            ' Passed unchanged to PerformRemotePowerOn by OnOff.
            Return m_RemotePowerOnMechanism
        End Get
        Set(ByVal value As RemotePowerOnSystem)
            m_RemotePowerOnMechanism = value
        End Set
    End Property

	Public ReadOnly Property UIState() As UIState
		Get
			Return m_UIState
		End Get
	End Property

	Public ReadOnly Property COMPortOpen() As Boolean
		Get
			' Reports the serial link itself, not PowerState. An amplifier in PoweredOff can still
			' have its link open.
			Return m_Connection.IsConnected
		End Get
	End Property

	'' Event handlers
	Private Sub m_Connection_VELDANIA2000ADetected(ByVal sender As Object, ByVal e As VELDANIA2000ADetectedEventArgs) Handles m_Connection.VELDANIA2000ADetected
		' Marks the amplifier as powered and connected once it answers. No RefreshStatus is called
		' here, so the Connected screen appears on the next event that refreshes, such as a
		' BandFrequencyChanged reply.
		m_AmplifierState.PowerLED = LedStatus.On
		m_AmplifierState.PowerState = PowerState.Connected

        ' Query the amplifiers current state
		m_Connection.GetCurrentFrequencySegmentInfo()

		' The check runs only while the flag is still set; see m_DeterminingOperateMode.
		If m_DeterminingOperateMode Then
            DetermineOperateMode()
        End If
	End Sub

    Private Sub m_Connection_ConnectionClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_Connection.ConnectionClosed
        ' Any closed link ends as Disconnected. The refresh then turns every LED off and enables
        ' Connect only when CanConnect holds.
        m_AmplifierState.PowerState = PowerState.Disconnected
        RefreshStatus()
    End Sub

    Private Sub m_Connection_AirTemperatureChanged(ByVal sender As Object, ByVal e As AirTemperatureEventArgs) Handles m_Connection.AirTemperatureChanged
        m_AmplifierState.CurrentAirTemp = e.Bars
        RefreshStatus()
    End Sub

    Private Sub m_Connection_RCUIsMeasuring(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.RCUIsMeasuring
        If m_AmplifierState.IsMeasuring Then
            m_AmplifierState.IsMeasuring = False
        End If

    End Sub

    Private Sub m_Connection_MeasurementMetricUpdated(ByVal sender As Object, ByVal e As MeasurementMetricUpdatedEventArgs) Handles m_Connection.MeasurementMetricUpdated
        ' A value is stored under each slot whose metric matches, so when MetricA and MetricB are
        ' the same metric both receive it. Values for metrics not selected are dropped, but they
        ' still trigger a refresh.
        If m_AmplifierState.MetricA = e.Metric Then
            m_AmplifierState.MetricAValue = e.Value
        End If
        If m_AmplifierState.MetricB = e.Metric Then
            m_AmplifierState.MetricBValue = e.Value
        End If
        RefreshStatus()
    End Sub

    Private Sub m_Connection_LEDStatusUpdate(ByVal sender As Object, ByVal e As LEDStatusEventArgs) Handles m_Connection.LEDStatusUpdate
        ' Any RefreshStatus reached while the flag is set does nothing. The flag is lowered before
        ' the single refresh at the end, so the display is rebuilt once per update.
        m_DoNotRefresh = True
        m_AmplifierState.OperateLED = e.OperateLED
        m_AmplifierState.StandbyLED = e.StandbyLED
        m_AmplifierState.PlateLED = e.PlateLED
        m_AmplifierState.DriveLED = e.DriveLED
        m_AmplifierState.HeaterLED = e.HeaterLED
        m_AmplifierState.ProtectionLED = e.ProtectionLED

        ' During the operate-mode check, a standby LED reported On counts as one of the two
        ' confirmations. A later Off report does not clear it.
        If m_DeterminingOperateMode Then
            If e.StandbyLED = LedStatus.On Then
                m_DOM_StandbyLEDOn = True
            End If
        End If
        m_DoNotRefresh = False
        RefreshStatus()
    End Sub

    Private Sub m_Connection_PowerOffComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.PowerOffComplete
        If SupportsRemotePowerOn Then
            ' Some amplifiers, such as the VELDANIA2000A remain powered on but "off" all the time. This has the advantage
            ' that the amplifier can always be controlled remotely and eliminates faffing about with the power because
            ' when the power comes back on again, the tubes are already warmed up. As the power remains on in this case 
            ' all the time, it is always possible to remotely turn the power on
            ' Hence we set the state to PoweredOff and not Disconnected.
            m_AmplifierState.PowerState = PowerState.PoweredOff
        Else
            ' Some amplifiers totally power off when turned off. In this case we disconnect and set the state to 
            ' disconnected.
            m_Connection.Disconnect()
            m_AmplifierState.PowerState = PowerState.Disconnected
        End If

        ' Refreshes in both branches: PoweredOff shows POWER IS OFF, and Disconnected shows
        ' DISCONNECTED with every LED off.
        RefreshStatus()
    End Sub

    Private Sub m_Connection_PowerOffCoolingTubes(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.PowerOffCoolingTubes
        ' Each of these handlers maps one connection event to one PowerState and refreshes. The
        ' screen text for each state comes from RefreshStatus.
        m_AmplifierState.PowerState = PowerState.PoweringOffCoolingTubes
        RefreshStatus()
    End Sub

    Private Sub m_Connection_PowerOffExecuted(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.PowerOffExecuted
        m_AmplifierState.PowerState = PowerState.PoweringOff
        RefreshStatus()
    End Sub

    Private Sub m_Connection_PowerOnExecuted(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.PowerOnExecuted
        m_AmplifierState.PowerState = PowerState.PoweringOn
        RefreshStatus()
    End Sub

    Private Sub m_Connection_HVOnExecuted(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.HVOnExecuted
        ' HV on counts as fully connected. This re-enables every control and shows the temperature
        ' and band screen.
        m_AmplifierState.PowerState = PowerState.Connected
        RefreshStatus()
    End Sub

    Private Sub m_Connection_ConnectionTimeout(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.ConnectionTimeout
        ' All amplifiers seem to sleep when they timeout. VELDANIA2000A at least.
        ' For VELDANIA28xx, the power is removed from the control board, hence they
        ' are disconnected. Hence we set the state to disconnected so that the 
        ' user interface works. The amplifier does come back.
        If SupportsRemotePowerOn Then
            ' Some amplifiers, such as the VELDANIA2000A remain powered on but "off" all the time.

            ' This has the advantage
            ' that the amplifier can always be controlled remotely and eliminates faffing about with the power because
            ' when the power comes back on again, the tubes are already warmed up. As the power remains on in this case 
            ' all the time, it is always possible to remotely turn the power on
            ' Hence we set the state to PoweredOff and not Disconnected.
            m_AmplifierState.PowerState = PowerState.PoweredOff

            ' V1.0.22 - Do not automatically disconnect on timeout - leave this to the host / Experts.
        Else
            ' Some amplifiers totally power off when turned off. In this case we disconnect and set the state to 
            ' disconnected.
            m_AmplifierState.PowerState = PowerState.Disconnected
            m_Connection.Disconnect()
        End If

        ' A timed-out amplifier with remote power-on shows POWER IS OFF with On/Off enabled and
        ' Disconnect still offered.
        RefreshStatus()
    End Sub

    Private Sub m_Connection_OperateModeOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.OperateModeOn
        ' OperateMode only affects the Connected screen's STBY/OPER tag and which command
        ' OperateStandby sends next.
        m_AmplifierState.OperateMode = OperateMode.Operate
        RefreshStatus()
    End Sub

    Private Sub m_Connection_StandbyModeOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Connection.StandbyModeOn
        If m_DeterminingOperateMode Then
            ' During the operate-mode check, receiving this event is the second confirmation the
            ' timer needs.
            m_DOM_StandbyMessageReceived = True
        End If
        m_AmplifierState.OperateMode = OperateMode.Standby
        RefreshStatus()
    End Sub

    Private Sub m_Connection_BandFrequencyChanged(ByVal sender As Object, ByVal e As BandFrequencyEventArgs) Handles m_Connection.BandFrequencyChanged
        m_AmplifierState.Band = e.Band
        m_AmplifierState.Segment = e.Segment
        m_AmplifierState.USRMode = e.USRMode
        m_AmplifierState.AntennaNumber = e.AntennaNumber
        RefreshStatus()
    End Sub

    Private Sub m_Connection_ReflectedPowerLedUpdated(ByVal sender As Object, ByVal e As PowerLedEventArgs) Handles m_Connection.ReflectedPowerLedUpdated
        RaiseEvent ReflectedPowerLedChanged(Me, e)
    End Sub

    Private Sub m_Connection_ForwardPowerLedUpdated(ByVal sender As Object, ByVal e As PowerLedEventArgs) Handles m_Connection.ForwardPowerLedUpdated
        RaiseEvent ForwardPowerLedChanged(Me, e)
    End Sub

    Private Sub m_Connection_AmplifierError(ByVal sender As Object, ByVal e As ErrorEventArgs) Handles m_Connection.AmplifierError
        ' Saved so that OperateStandby can restore it. If an error arrives while already in
        ' ErrorState, ErrorState itself is saved.
        m_AmplifierState.PowerStatePriorToError = m_AmplifierState.PowerState

        Dim TwoLineError() As String = e.Message.Split("|"c)
        m_AmplifierState.CurrentErrorMessageLine1 = TwoLineError(0).Replace("$var$", e.ParameterValue)
        If TwoLineError.Length = 2 Then
            m_AmplifierState.CurrentErrorMessageLine2 = TwoLineError(1).Replace("$var$", e.ParameterValue)
        Else
            m_AmplifierState.CurrentErrorMessageLine2 = ""
        End If

        ' Pad line 1 up to twenty characters
        If m_AmplifierState.CurrentErrorMessageLine1.Length < 20 Then
            ' Centres the text in 20 columns; for example, a 14-character line gets 3 spaces on
            ' each side. Lines of 20 or more characters are left as they are.
            Dim SpareSpace As Integer = 20 - m_AmplifierState.CurrentErrorMessageLine1.Length

            If SpareSpace Mod 2 = 0 Then
                'If it divides evenly, simply centre the string.
                m_AmplifierState.CurrentErrorMessageLine1 = StrDup(SpareSpace \ 2, " ") + m_AmplifierState.CurrentErrorMessageLine1 + StrDup(SpareSpace \ 2, " ")
            Else
                'If it is not a multiple of 2, remove one character, center the string and add again to equal 20. (If length was four for example
                '3 spaces would get added, not 4).
                SpareSpace -= 1
                ' Odd example: 15 characters leave 5 spare. That is reduced to 4, giving 2 spaces
                ' on each side plus one trailing space, 20 in total.
                m_AmplifierState.CurrentErrorMessageLine1 = StrDup(SpareSpace \ 2, " ") + m_AmplifierState.CurrentErrorMessageLine1 + StrDup(SpareSpace \ 2, " ") + " "
            End If
        End If

        ' Pad line 2 up to twenty characters
        If m_AmplifierState.CurrentErrorMessageLine2.Length < 20 Then
            Dim SpareSpace As Integer
            SpareSpace = 20 - m_AmplifierState.CurrentErrorMessageLine2.Length
            If SpareSpace Mod 2 = 0 Then
                'If it divides evenly, simply centre the string.
                m_AmplifierState.CurrentErrorMessageLine2 = StrDup(SpareSpace \ 2, " ") + m_AmplifierState.CurrentErrorMessageLine2 + StrDup(SpareSpace \ 2, " ")
            Else
                'If it is not a multiple of 2, remove one character, center the string and add again to equal 20. (If length was four for example
                '3 spaces would get added, not 4).
                SpareSpace -= 1
                m_AmplifierState.CurrentErrorMessageLine2 = StrDup(SpareSpace \ 2, " ") + m_AmplifierState.CurrentErrorMessageLine2 + StrDup(SpareSpace \ 2, " ") + " "
            End If
        End If

        ' Set last, after the text is ready. There is no refresh here, so the error lines reach
        ' DisplayLine1 and DisplayLine2 on the next RefreshStatus.
        m_AmplifierState.PowerState = PowerState.ErrorState

    End Sub

    '' Utility Methods

    Public Sub OperateStandby()
        ' Leaving ErrorState restores the saved state without a refresh.
        If m_AmplifierState.PowerState = PowerState.ErrorState Then
            ' If we are in an error state, swap it for the last standard state
            m_AmplifierState.PowerState = m_AmplifierState.PowerStatePriorToError
        End If

        ' The toggle depends only on OperateMode, so any mode other than Standby sends the standby
        ' command.
        If m_AmplifierState.OperateMode = OperateMode.Standby Then
            m_Connection.EnterOperateMode()
        Else
            m_Connection.EnterStandbyMode()
        End If
    End Sub

    Public Sub OnOff()
        ' Only two states act: Connected turns the amplifier off, and PoweredOff powers it on when
        ' remote power-on is supported. Any other state does nothing, including ErrorState, where
        ' the control is enabled.
        If m_AmplifierState.PowerState = PowerState.Connected Then
            m_Connection.TurnAmplifierOff()
        ElseIf m_AmplifierState.PowerState = PowerState.PoweredOff AndAlso SupportsRemotePowerOn Then
            m_Connection.PerformRemotePowerOn(m_RemotePowerOnMechanism)
        End If
    End Sub

    Public Sub SelectAntenna0()
        m_Connection.SelectAntenna(0)
    End Sub
    Public Sub SelectAntenna1()
        m_Connection.SelectAntenna(1)
    End Sub
    Public Sub SelectAntenna2()
        m_Connection.SelectAntenna(2)
    End Sub
    Public Sub SelectAntenna3()
        m_Connection.SelectAntenna(3)
    End Sub
    Public Sub SelectAntenna4()
        m_Connection.SelectAntenna(4)
    End Sub
    Public Sub SelectAntenna5()
        m_Connection.SelectAntenna(5)
    End Sub
    Public Sub SelectAntenna6()
        m_Connection.SelectAntenna(6)
    End Sub
    Public Sub SelectAntenna7()
        m_Connection.SelectAntenna(7)
    End Sub
    Public Sub SelectAntenna8()
        m_Connection.SelectAntenna(8)
    End Sub
    Public Sub SelectAntenna9()
        m_Connection.SelectAntenna(9)
    End Sub

    Public Sub Connect()
        ' With m_Connecting set, the refresh below, and any refresh raised by the disconnect, show
        ' CONNECTING instead of DISCONNECTED.
        m_Connecting = True
        m_UIState.ConnectEnabled = False
        m_UIState.DisconnectEnabled = True

        RefreshStatus()

        If m_Connection.IsConnected Then m_Connection.Disconnect()
        ' Set before m_Connecting drops, so later refreshes take the Connecting case, which shows
        ' the same screen.
        m_AmplifierState.PowerState = PowerState.Connecting
        m_Connecting = False

        ' Uses the stored upper-case port name. No state is set after the call; later changes come
        ' only from connection events.
        m_Connection.Connect(m_CurrentCOMPort)
    End Sub

    Public Sub Disconnect()
        m_Connection.Disconnect()
        ' Only the Connect and Disconnect flags change here. PowerState and the display change
        ' only when a connection event, such as ConnectionClosed, reports it.
        m_UIState.ConnectEnabled = True
        m_UIState.DisconnectEnabled = False
        m_Connection.Disconnect()
    End Sub

    Public Sub StartMeasuring(ByVal MetricA As MeasurementMetricType, ByVal MetricB As MeasurementMetricType)
        m_AmplifierState.MetricA = MetricA
        m_AmplifierState.MetricB = MetricB
        ' The stored pair is sent, so that SetMetricA and SetMetricB can later resend both
        ' metrics.
        m_Connection.StartMeasurement(m_AmplifierState.MetricA, m_AmplifierState.MetricB)
        m_UIState.StopMeasuringEnabled = True
        m_UIState.StartMeasuringEnabled = False
        ' Set after the command, with no refresh. The Connected refresh uses it to add the metric
        ' lines and swap the start and stop flags.
        m_AmplifierState.IsMeasuring = True
    End Sub

    Public Sub SetFrequencyBand(ByVal FrequencyHertz As Integer)
        ' Ignored without any error while the serial link is closed.
        If m_Connection.IsConnected Then
            m_Connection.SetFrequencyBand(FrequencyHertz)
        End If
    End Sub

    Public Sub StopMeasuring()
        m_Connection.StopMeasuring()
        m_UIState.StopMeasuringEnabled = False
        m_UIState.StartMeasuringEnabled = True
        m_AmplifierState.IsMeasuring = False
    End Sub

    Public Sub SetMetricB(ByVal Metric As MeasurementMetricType)
        ' Changing either metric while measuring restarts the measurement with both current
        ' metrics. Otherwise the choice is only stored for the next StartMeasuring.
        m_AmplifierState.MetricB = Metric
        If m_AmplifierState.IsMeasuring Then
            m_Connection.StartMeasurement(m_AmplifierState.MetricA, m_AmplifierState.MetricB)
        End If
    End Sub

    Public Sub SetMetricA(ByVal Metric As MeasurementMetricType)
        m_AmplifierState.MetricA = Metric
        If m_AmplifierState.IsMeasuring Then
            m_Connection.StartMeasurement(m_AmplifierState.MetricA, m_AmplifierState.MetricB)
        End If
    End Sub


    Private Sub RefreshStatus()
        ' A suppressed refresh raises no StateChanged, so whoever suppresses it must refresh
        ' afterwards, as LEDStatusUpdate does.
        If m_DoNotRefresh Then Return

        If m_Connecting Then
            ' Bypass the normal process because we don't want to do this in response to a state
            ' change. When Connect() is called, the adaptor is immediately disconnected first
            ' and this will generate a state change and connect to the COM port before the amp
            ' state is displayed as disconnected. This results in a short flash of "disconnected"
            ' before the connection attempt actually takes place. The user sees "disconnected"
            ' for a split second and things go a bit strange.

            m_AmplifierState.DisplayLine1 = "     CONNECTING     "
            m_AmplifierState.DisplayLine2 = "    PLEASE WAIT...  "
            m_AmplifierState.DisplayLine3 = "                    "
            m_AmplifierState.DisplayLine4 = "                    "

            m_AmplifierState.PowerLED = LedStatus.Off
            m_AmplifierState.OperateLED = LedStatus.Off
            m_AmplifierState.StandbyLED = LedStatus.Off
            m_AmplifierState.PlateLED = LedStatus.Off
            m_AmplifierState.DriveLED = LedStatus.Off
            m_AmplifierState.HeaterLED = LedStatus.Off
            m_AmplifierState.ProtectionLED = LedStatus.Off

            m_UIState.OperateStandbyEnabled = False
            m_UIState.OnOffEnabled = False
            m_UIState.Antenna0Enabled = False
            m_UIState.Antenna1Enabled = False
            m_UIState.Antenna2Enabled = False
            m_UIState.Antenna3Enabled = False
            m_UIState.Antenna4Enabled = False
            m_UIState.Antenna5Enabled = False
            m_UIState.Antenna6Enabled = False
            m_UIState.Antenna7Enabled = False
            m_UIState.Antenna8Enabled = False
            m_UIState.Antenna9Enabled = False
            m_UIState.StartMeasuringEnabled = False
            m_UIState.StopMeasuringEnabled = False
            m_UIState.MetricASelectionEnabled = False
            m_UIState.MetricBSelectionEnabled = False
            m_UIState.DisconnectEnabled = True
            m_UIState.ConnectEnabled = False
        Else

        Select Case m_AmplifierState.PowerState

            Case PowerState.Disconnected

                ' Each fixed message is padded to exactly 20 characters to fill one display line.
                m_AmplifierState.DisplayLine1 = "    DISCONNECTED    "
                m_AmplifierState.DisplayLine2 = "                    "
                m_AmplifierState.DisplayLine3 = "                    "
                m_AmplifierState.DisplayLine4 = "                    "

                m_AmplifierState.PowerLED = LedStatus.Off
                m_AmplifierState.OperateLED = LedStatus.Off
                m_AmplifierState.StandbyLED = LedStatus.Off
                m_AmplifierState.PlateLED = LedStatus.Off
                m_AmplifierState.DriveLED = LedStatus.Off
                m_AmplifierState.HeaterLED = LedStatus.Off
                m_AmplifierState.ProtectionLED = LedStatus.Off

                m_UIState.OperateStandbyEnabled = False
                m_UIState.OnOffEnabled = False
                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = False
                ' Connect is offered only when a non-blank port is set.
                If m_Connecting Or Not m_AmplifierState.CanConnect Then
                    m_UIState.ConnectEnabled = False
                Else
                    m_UIState.ConnectEnabled = True
                End If

            Case PowerState.Connecting

                m_AmplifierState.DisplayLine1 = "     CONNECTING     "
                m_AmplifierState.DisplayLine2 = "    PLEASE WAIT...  "
                m_AmplifierState.DisplayLine3 = "                    "
                m_AmplifierState.DisplayLine4 = "                    "

                m_AmplifierState.PowerLED = LedStatus.Off
                m_AmplifierState.OperateLED = LedStatus.Off
                m_AmplifierState.StandbyLED = LedStatus.Off
                m_AmplifierState.PlateLED = LedStatus.Off
                m_AmplifierState.DriveLED = LedStatus.Off
                m_AmplifierState.HeaterLED = LedStatus.Off
                m_AmplifierState.ProtectionLED = LedStatus.Off

                m_UIState.OperateStandbyEnabled = False
                m_UIState.OnOffEnabled = False
                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False

            ' The amplifier stays reachable in this state, so Disconnect stays enabled while every
            ' LED reads off.
            Case PowerState.PoweredOff

                m_AmplifierState.DisplayLine1 = "    POWER IS OFF    "
                m_AmplifierState.DisplayLine2 = "                    "
                m_AmplifierState.DisplayLine3 = "                    "
                m_AmplifierState.DisplayLine4 = "                    "

                m_AmplifierState.PowerLED = LedStatus.Off
                m_AmplifierState.OperateLED = LedStatus.Off
                m_AmplifierState.StandbyLED = LedStatus.Off
                m_AmplifierState.PlateLED = LedStatus.Off
                m_AmplifierState.DriveLED = LedStatus.Off
                m_AmplifierState.HeaterLED = LedStatus.Off
                m_AmplifierState.ProtectionLED = LedStatus.Off

                m_UIState.OperateStandbyEnabled = False
                ' If we support remote power switching, this will be enabled
                If SupportsRemotePowerOn Then
                    m_UIState.OnOffEnabled = True
                Else
                    m_UIState.OnOffEnabled = False
                End If

                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False

            Case PowerState.PoweringOff

                m_AmplifierState.DisplayLine1 = "    POWERING OFF    "
                m_AmplifierState.DisplayLine2 = "    PLEASE WAIT...  "
                m_AmplifierState.DisplayLine3 = "                    "
                m_AmplifierState.DisplayLine4 = "                    "

                m_AmplifierState.PowerLED = LedStatus.On
                m_AmplifierState.OperateLED = LedStatus.Off
                m_AmplifierState.StandbyLED = LedStatus.Off
                m_AmplifierState.PlateLED = LedStatus.Off
                m_AmplifierState.DriveLED = LedStatus.Off
                m_AmplifierState.HeaterLED = LedStatus.Off
                m_AmplifierState.ProtectionLED = LedStatus.Off

                m_UIState.OperateStandbyEnabled = False
                m_UIState.OnOffEnabled = False
                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False

            Case PowerState.PoweringOffCoolingTubes

                m_AmplifierState.DisplayLine1 = "    COOLING TUBES   "
                m_AmplifierState.DisplayLine2 = "    PLEASE WAIT...  "
                m_AmplifierState.DisplayLine3 = "                    "
                m_AmplifierState.DisplayLine4 = "                    "

                m_AmplifierState.PowerLED = LedStatus.On
                m_AmplifierState.OperateLED = LedStatus.Off
                m_AmplifierState.StandbyLED = LedStatus.Off
                m_AmplifierState.PlateLED = LedStatus.Off
                m_AmplifierState.DriveLED = LedStatus.Off
                m_AmplifierState.HeaterLED = LedStatus.Off
                m_AmplifierState.ProtectionLED = LedStatus.Off

                m_UIState.OperateStandbyEnabled = False
                m_UIState.OnOffEnabled = False
                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False

            Case PowerState.PoweringOn

                m_AmplifierState.DisplayLine1 = "POWER ON IN PROGRESS"
                m_AmplifierState.DisplayLine2 = "    PLEASE WAIT...  "
                m_AmplifierState.DisplayLine3 = "                    "
                m_AmplifierState.DisplayLine4 = "                    "

                m_AmplifierState.PowerLED = LedStatus.On
                m_AmplifierState.OperateLED = LedStatus.Off
                m_AmplifierState.StandbyLED = LedStatus.Off
                m_AmplifierState.PlateLED = LedStatus.Off
                m_AmplifierState.DriveLED = LedStatus.Off
                m_AmplifierState.HeaterLED = LedStatus.Off
                m_AmplifierState.ProtectionLED = LedStatus.Off

                m_UIState.OperateStandbyEnabled = False
                m_UIState.OnOffEnabled = False
                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False

            Case PowerState.ErrorState
                ' Note that the PowerState does not change but the DisplayLine1 and Line2
                ' settings reflect the error messages sent from the Field Replacable Unit.

                m_AmplifierState.DisplayLine1 = m_AmplifierState.CurrentErrorMessageLine1
                m_AmplifierState.DisplayLine2 = m_AmplifierState.CurrentErrorMessageLine2

                ' Both controls stay enabled. OperateStandby leaves ErrorState by restoring the
                ' saved state, while OnOff does nothing in this state.
                m_UIState.OperateStandbyEnabled = True
                m_UIState.OnOffEnabled = True
                m_UIState.Antenna0Enabled = False
                m_UIState.Antenna1Enabled = False
                m_UIState.Antenna2Enabled = False
                m_UIState.Antenna3Enabled = False
                m_UIState.Antenna4Enabled = False
                m_UIState.Antenna5Enabled = False
                m_UIState.Antenna6Enabled = False
                m_UIState.Antenna7Enabled = False
                m_UIState.Antenna8Enabled = False
                m_UIState.Antenna9Enabled = False
                m_UIState.StartMeasuringEnabled = False
                m_UIState.StopMeasuringEnabled = False
                m_UIState.MetricASelectionEnabled = False
                m_UIState.MetricBSelectionEnabled = False
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False


            ' LEDs are not set in this case. They keep the values last reported by LEDStatusUpdate
            ' or set by VELDANIA2000ADetected.
            Case PowerState.Connected

                ' The amplifier should be fully on, so only the correct options should be enabled
                ' either standby or operate should be off.
                m_UIState.OnOffEnabled = True
                m_UIState.OperateStandbyEnabled = True
                m_UIState.Antenna0Enabled = True
                m_UIState.Antenna1Enabled = True
                m_UIState.Antenna2Enabled = True
                m_UIState.Antenna3Enabled = True
                m_UIState.Antenna4Enabled = True
                m_UIState.Antenna5Enabled = True
                m_UIState.Antenna6Enabled = True
                m_UIState.Antenna7Enabled = True
                m_UIState.Antenna8Enabled = True
                m_UIState.Antenna9Enabled = True
                m_UIState.DisconnectEnabled = True
                m_UIState.ConnectEnabled = False

                ' The format of the display is:
                '      "°C¬¬¬¬¬__ STBY"
                '      "00.000-01.875 AM USR"

                ' Build a string containing (in non printable WinKey code) the air temperature
                Dim Line1 As String = "£C" + StrDup(m_AmplifierState.CurrentAirTemp, "¬"c) + StrDup(13 - m_AmplifierState.CurrentAirTemp, "_"c) + " "
                ' Any mode other than Standby shows OPER.
                If m_AmplifierState.OperateMode = OperateMode.Standby Then
                    Line1 = Line1 + "STBY"
                Else
                    Line1 = Line1 + "OPER"
                End If
                m_AmplifierState.DisplayLine1 = Line1

                Dim Line2 As String
                If (m_AmplifierState.Segment IsNot Nothing) Then
                    ' Frequencies are divided by 1000 and formatted as 00.000. For example,
                    ' segment bounds 0 and 1875 give "00.000-01.875 ", 14 characters, the same
                    ' length as the UNKNOWN SEG text.
                    Line2 = (m_AmplifierState.Segment.LowerFrequency / 1000).ToString("00.000") + "-" + (m_AmplifierState.Segment.UpperFrequency / 1000).ToString("00.000") + " "
                Else
                    Line2 = "UNKNOWN SEG   "
                End If
                ' Antenna 0 is labelled AM; any other antenna is labelled A followed by its number
                ' and a space.
                If m_AmplifierState.AntennaNumber = 0 Then
                    Line2 = Line2 + "AM "
                Else
                    Line2 = Line2 + "A" + m_AmplifierState.AntennaNumber.ToString + " "
                End If
                If m_AmplifierState.USRMode Then
                    Line2 = Line2 + "USR"
                Else
                    Line2 = Line2 + "DEF"
                End If
                m_AmplifierState.DisplayLine2 = Line2

                Dim Line3 As String = "                    "
                Dim Line4 As String = "                    "

                If (m_AmplifierState.IsMeasuring = True) Then
                    m_UIState.StartMeasuringEnabled = False
                    m_UIState.StopMeasuringEnabled = True

                    Line3 = " " & VELDANIA2000Connection.GetMeasurementTitle(m_AmplifierState.MetricA) & "  " & VELDANIA2000Connection.GetMeasurementTitle(m_AmplifierState.MetricB) & " "
                    ' Each value is left-justified in 8 columns; for example, "12.5" gets four
                    ' trailing spaces. Values must be at most 8 characters, because StrDup rejects
                    ' a negative count.
                    Line4 = " " & m_AmplifierState.MetricAValue & StrDup(8 - m_AmplifierState.MetricAValue.Length, " "c) & "  " & m_AmplifierState.MetricBValue & StrDup(8 - m_AmplifierState.MetricBValue.Length, " "c) & " "
                Else
                    m_UIState.StartMeasuringEnabled = True
                    m_UIState.StopMeasuringEnabled = False
                End If

                m_AmplifierState.DisplayLine3 = Line3
                m_AmplifierState.DisplayLine4 = Line4

                m_UIState.MetricASelectionEnabled = True
                m_UIState.MetricBSelectionEnabled = True

        End Select
        End If

        ' Raised for every refresh that was not suppressed, including the connecting branch.
        RaiseEvent StateChanged(Me, New System.EventArgs)
    End Sub


    ''' <summary>
    ''' Starts the one-second operate-mode check: it clears both confirmations, commands standby,
    ''' and leaves the decision to the timer.
    ''' </summary>
    Private Sub DetermineOperateMode()
        m_DeterminingOperateMode = True
        m_DOM_StandbyLEDOn = False
        m_DOM_StandbyMessageReceived = False

        m_Connection.EnterStandbyMode()

        m_DetermineOperateModeTimer.Start()

    End Sub

    Private Sub m_DetermineOperateModeTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_DetermineOperateModeTimer.Elapsed
        ' Stopped first so the handler acts once per check. Clearing the flag ends recording by
        ' the standby handlers.
        m_DetermineOperateModeTimer.Stop()
        m_DeterminingOperateMode = False

        ' Operate mode is requested only when both the standby LED and the standby event were seen
        ' within the second. Otherwise the standby LED is set on locally, with no refresh, so it
        ' shows on the next refresh.
        If (m_DOM_StandbyLEDOn = True) And (m_DOM_StandbyMessageReceived = True) Then
            m_Connection.EnterOperateMode()
        Else
            m_AmplifierState.StandbyLED = LedStatus.On
        End If
    End Sub

End Class
