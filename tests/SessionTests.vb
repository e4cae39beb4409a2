Imports System.Drawing
Imports System.ServiceModel
Imports System.Windows.Forms
Imports IxroLix.Framework.Configuration
Imports IxroLix.Framework.Hardware
Imports IxroLix.Framework.Hardware.Remoting
Imports Xunit

''' <summary>
''' The program's jobs, reached the way a user reaches them, on a running Session.
''' </summary>
Public Class SessionTests
    Implements IClassFixture(Of SessionFixture)

    ''' <summary>
    ''' The fixture holding the running Session; xUnit creates one instance for the whole class, so
    ''' anything a test changes in the Session, its panel or its saved settings is still there for
    ''' the tests that run after it.
    ''' </summary>
    Private ReadOnly m_Program As SessionFixture

    Public Sub New(ByVal Program As SessionFixture)
        m_Program = Program
    End Sub

    ''' <summary>
    ''' Clicks a tray menu item found by its field name through OnUI, not BeginOnUI, so it suits
    ''' items whose handlers return without waiting on a modal dialog.
    ''' </summary>
    Private Sub Click(ByVal MenuItemName As String)
        m_Program.OnUI(Sub() m_Program.TrayItem(MenuItemName).PerformClick())
    End Sub

    ''' <summary>
    ''' Double-clicks the tray icon, which opens the control panel.
    ''' </summary>
    Private Sub ShowPanel()
        ' The double-click handler is private, so it is found by reflection and invoked with a
        ' null sender and a left-button, two-click MouseEventArgs at 0,0; if the handler is
        ' renamed in Session, GetMethod returns Nothing and this fails at run time.
        m_Program.OnUI(Sub() GetType(Session).GetMethod("m_TrayIcon_MouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m_Program.Session, {Nothing, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)}))
    End Sub

    ''' <summary>
    ''' Chooses Configuration... on the tray menu and gives the dialog it opens.
    ''' </summary>
    Private Function OpenConfiguration() As ConfigurationDialog
        ' BeginOnUI is needed because the click shows the dialog modally and would not return
        ' until it closed; WaitForForm then picks up the dialog once it is open.
        m_Program.BeginOnUI(Sub() m_Program.TrayItem("m_ConfigurationMenuItem").PerformClick())
        Return m_Program.WaitForForm(Of ConfigurationDialog)()
    End Function

    ''' <summary>
    ''' Opens Configuration..., chooses the port as a Windows machine would list it, makes Change
    ''' and chooses OK.
    ''' </summary>
    Private Sub SaveConfiguration(ByVal Change As Action(Of ConfigurationDialog))
        Dim Dialog As ConfigurationDialog = OpenConfiguration()
        m_Program.OnUI(Sub()
                           ' COM250 is added and then chosen, so the dialog has a port selected
                           ' whatever ports this machine has; Change then runs before OK in the
                           ' same UI call, so it sees and can override the chosen port.
                           Dialog.cboCOMPort.Items.Add("COM250")
                           Dialog.cboCOMPort.SelectedItem = "COM250"
                           Change(Dialog)
                           Dialog.cmdOK.PerformClick()
                       End Sub)
        ' OK's handler closes the dialog, so the caller waits until no ConfigurationDialog is open
        ' before it reads any saved setting.
        WaitUntilClosed(Of ConfigurationDialog)()
    End Sub

    Private Sub WaitUntilClosed(Of T As Form)()
        ' Application.OpenForms is read on the UI thread through OnUI, and WaitFor polls this
        ' check until no form of type T remains open.
        SessionFixture.WaitFor(Function() m_Program.OnUI(Function() Not Application.OpenForms.OfType(Of T).Any))
    End Sub

    Private Function Panel() As ControlPanelMini
        ' Read from the Session's private field on every call, because switching panel type
        ' replaces the field with a different form; a reference kept from before a switch would
        ' still be the old panel.
        Return DirectCast(m_Program.Get("m_ControlPanel"), ControlPanelMini)
    End Function

    ''' <summary>
    ''' Draws the expected lines on a fresh panel-sized display and compares the sets of lit LEDs,
    ''' so the panel matches only when exactly the same LEDs are lit, not merely a superset.
    ''' </summary>
    Private Function ShowsOnDisplay(ByVal ParamArray Lines() As String) As Boolean
        Return m_Program.OnUI(Function()
                                  Using Expected As LedMatrixControl = DisplayControlTests.NewPanelDisplay()
                                      For Index As Integer = 0 To Lines.Length - 1
                                          Expected.AddTextItem(Lines(Index), New Point(0, Index * 8), ItemDirection.Right, ItemSpeed.Idle)
                                      Next
                                      Return DisplayControlTests.LitLeds(Panel.MatrixControl).SetEquals(DisplayControlTests.LitLeds(Expected))
                                  End Using
                              End Function)
    End Function

    Private Shared Function StoredSettings() As IConfig
        ' A new XmlConfigSource is made on each call, so values saved by the program just before
        ' are read back from the file in the roaming application-data folder.
        Dim FileName As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VELVARA Systems\VELDANIA Director\IxroLix.Config.xml"
        ' Each test passes a default to GetInt32, GetBoolean or GetString that differs from the
        ' value it expects (-1, the opposite Boolean, an empty string), so a key missing from the
        ' file fails the assertion.
        Return New XmlConfigSource(FileName).Configs("VELDANIAConfiguration")
    End Function

    ''' <summary>
    ''' Connects the session's state manager, then gives its connection the amplifier's replies.
    ''' </summary>
    Private Function ConnectAmplifier() As VELDANIA2000Connection
        ' Reaches through the wrapper's private proxy to the state manager behind it, and then to
        ' its connection, by field name; giving that connection bytes directly lets the tests play
        ' the amplifier's replies with no device on the port.
        Dim Manager As Object = HardwareTests.Member(HardwareTests.Member(m_Program.Session.StateManager, "m_Proxy"), "m_StateManager")
        Dim Connection As VELDANIA2000Connection = DirectCast(HardwareTests.Member(Manager, "m_Connection"), VELDANIA2000Connection)
        ' The panel is shown first, so the replies decoded below have a display to reach.
        ShowPanel()
        m_Program.OnUI(Sub() m_Program.Session.StateManager.Connect())
        ' The two replies are decoded in this order right after Connect, and every test that calls
        ' this builds on the state they leave.
        Receive(Connection, "L")
        Receive(Connection, "W1:0312")
        Return Connection
    End Function

    Private Shared Sub Receive(ByVal Connection As VELDANIA2000Connection, ByVal Command As String)
        ' Frames Command as two fixed leading bytes, then each character as one byte, then a
        ' carriage return; for example "I5" becomes the two fixed bytes, 73, 53 and 13. CByte
        ' throws OverflowException for any character above 255, so commands must stay within that
        ' range.
        Connection.DecodeMessages(New Byte() {&H71, &H41}.Concat(Command.Select(Function(c) CByte(AscW(c)))).Concat(New Byte() {&HD}).ToArray)
    End Sub

    <Fact>
    Public Sub StartShowsTheTrayMenuAndTheControlPanelAtItsPlace()
        Dim Tray As NotifyIcon = DirectCast(m_Program.Get("m_TrayIcon"), NotifyIcon)
        ' The tray icon must be visible, have an icon and carry the program's name as its text.
        Assert.True(m_Program.OnUI(Function() Tray.Visible AndAlso Tray.Icon IsNot Nothing AndAlso Tray.Text = "VELDANIA Director"))
        ' Compared in order, with separators as "-" and the ampersands that mark access keys, so
        ' an added, removed or reordered item fails.
        Assert.Equal({"&Configuration...", "Control Panel Type", "Keep on top", "-", "Connect", "Disconnect", "-", "&About...", "-", "E&xit"},
                     m_Program.OnUI(Function() Tray.ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(Item) Item.Text).ToArray))
        Assert.Equal({"Large", "Mini"}, m_Program.OnUI(Function() m_Program.TrayItem("m_ControlPanelTypeMenuItem").MenuItems.Cast(Of MenuItem).Select(Function(Item) Item.Text).ToArray))
        ' No splash screen may still be open once the session has started.
        Assert.Empty(m_Program.OnUI(Function() Application.OpenForms.OfType(Of SplashScreen).ToList))
        ' Keep on top, saved on, is shown checked and keeps the panel on top.
        Assert.True(m_Program.OnUI(Function() m_Program.TrayItem("m_KeepOnTopMenuItem").Checked AndAlso Panel.TopMost))

        Assert.IsType(Of ControlPanelMini)(Panel)
        Assert.True(m_Program.OnUI(Function() Panel.Visible))
        ' 40,50 is the Mini panel's starting place as the session finds it saved.
        Assert.Equal(New Point(40, 50), m_Program.OnUI(Function() Panel.Location))
        ' With no connection, only the first line is lit: DISCONNECTED centred in 20 characters,
        ' four spaces on each side.
        Assert.True(ShowsOnDisplay("    DISCONNECTED    "))
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersionAndClosesWithOK()
        m_Program.BeginOnUI(Sub() m_Program.TrayItem("m_AboutMenuItem").PerformClick())
        Dim About As AboutDialog = m_Program.WaitForForm(Of AboutDialog)()
        ' The texts of all top-level controls are joined with spaces, so the checks find the name
        ' and version whichever label holds them.
        Dim Text As String = m_Program.OnUI(Function() String.Join(" ", About.Controls.Cast(Of Control).Select(Function(Item) Item.Text)))
        Assert.Contains("VELDANIA Director", Text)
        ' The expected version is the Session assembly's full four-part version.
        Assert.Contains("Version " & GetType(Session).Assembly.GetName.Version.ToString, Text)
        ' The dialog's AcceptButton is clicked, whatever the button is named.
        m_Program.OnUI(Sub() DirectCast(About.AcceptButton, Button).PerformClick())
        WaitUntilClosed(Of AboutDialog)()
    End Sub

    <Fact>
    Public Sub InstanceIdHoldsTheAssemblyGuidAndMajorMinorVersion()
        Dim GetId As Reflection.MethodInfo = GetType(Session).GetMethod("GetApplicationInstanceID", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim Program As Reflection.Assembly = GetType(Session).Assembly
        Dim Id As String = CStr(GetId.Invoke(Nothing, {Program}))
        ' Calling the method twice must give the same ID.
        Assert.Equal(Id, CStr(GetId.Invoke(Nothing, {Program})))
        Assert.Equal("20e7ae57-d93c-4163-86c7-4e7c7dff5bc9" & Program.GetName.Version.Major & "." & Program.GetName.Version.Minor, Id)
    End Sub

    <Fact>
    Public Sub ConfigurationDialogLoadsAndSavesThePowerOnMechanism()
        Dim Dialog As ConfigurationDialog = OpenConfiguration()
        m_Program.OnUI(Sub()
                           ' The starting mechanism shows as DTR & RTS ON.
                           Assert.Equal("DTR & RTS ON", Dialog.cboPowerOnMechanism.SelectedItem)
                           ' Remote disables the COM port and enables the address and network port
                           ' fields; Local reverses all three.
                           Dialog.optRemote.Checked = True
                           Assert.False(Dialog.cboCOMPort.Enabled)
                           Assert.True(Dialog.txtRemoteAddress.Enabled AndAlso Dialog.txtNetworkPort.Enabled)
                           Dialog.optLocal.Checked = True
                           Assert.True(Dialog.cboCOMPort.Enabled)
                           Assert.False(Dialog.txtRemoteAddress.Enabled OrElse Dialog.txtNetworkPort.Enabled)
                           ' The port as a Windows machine would list it.
                           Dialog.cboCOMPort.Items.Add("COM250")
                           Dialog.cboCOMPort.SelectedItem = "COM250"
                           Dialog.cboPowerOnMechanism.SelectedItem = "RTS ON"
                           Dialog.cmdOK.PerformClick()
                       End Sub)
        WaitUntilClosed(Of ConfigurationDialog)()
        ' The file stores the chosen RTS ON as 0, while the live settings give
        ' RemotePowerOnSystem.RTS.
        Assert.Equal(0, StoredSettings.GetInt32("RemotePowerOnMechanism", -1))
        Assert.Equal(RemotePowerOnSystem.RTS, CType(SessionFixture.Settings.RemotePowerOnMechanism, RemotePowerOnSystem))

        ' With remote power on checked and no mechanism chosen, OK keeps the saved mechanism.
        SaveConfiguration(Sub(Shown)
                              Assert.Equal("RTS ON", Shown.cboPowerOnMechanism.SelectedItem)
                              Shown.cboPowerOnMechanism.SelectedItem = Nothing
                          End Sub)
        Assert.Equal(0, StoredSettings.GetInt32("RemotePowerOnMechanism", -1))
    End Sub

    <Fact>
    Public Sub ConfigurationDialogRefusesAPortThatIsNotANumberAndAnEmptyRemoteAddress()
        Dim Dialog As ConfigurationDialog = OpenConfiguration()
        ' Kept so the end of the test can show that Cancel left the setting as it was, after both
        ' refused attempts.
        Dim Allowed As Boolean = SessionFixture.Settings.AllowRemoteConnections
        ' Two mistakes are made in turn on the same open dialog: a network port containing a
        ' letter, then a remote address of one space, which must be refused like an empty one.
        For Each Mistake As Action In New Action() {Sub()
                                                        Dialog.chkAllowRemoteConnections.Checked = True
                                                        Dialog.txtNetworkPort.Text = "88x"
                                                    End Sub,
                                                    Sub()
                                                        ' The port is set to a valid number first, so in the
                                                        ' second case only the address is wrong.
                                                        Dialog.txtNetworkPort.Text = "18873"
                                                        Dialog.optRemote.Checked = True
                                                        Dialog.txtRemoteAddress.Text = " "
                                                    End Sub}
            m_Program.OnUI(Mistake)
            ' BeginOnUI is needed because OK's handler shows the warning modally.
            m_Program.BeginOnUI(Sub() Dialog.cmdOK.PerformClick())
            Dim Warning As Form = m_Program.WaitForForm(Of Form)("Warning")
            m_Program.OnUI(Sub() Warning.Close())
            ' Waits until the warning has gone, so the next pass's WaitForForm cannot find this
            ' one again.
            SessionFixture.WaitFor(Function() m_Program.OnUI(Function() Not Application.OpenForms.OfType(Of Form).Any(Function(Open) Open.Text = "Warning")))
            ' After a refusal the dialog stays open for the user to correct it.
            Assert.True(m_Program.OnUI(Function() Dialog.Visible))
        Next
        m_Program.OnUI(Sub() Dialog.cmdCancel.PerformClick())
        WaitUntilClosed(Of ConfigurationDialog)()
        ' Cancel saves nothing, so neither remote setting changes.
        Assert.Equal(Allowed, SessionFixture.Settings.AllowRemoteConnections)
        Assert.False(SessionFixture.Settings.UseRemoteConnection)
    End Sub

    <Fact>
    Public Sub PanelTypeAndKeepOnTopAreSavedAndEachPanelKeepsItsOwnPlace()
        ShowPanel()
        ' Keep on top starts on, so this first click turns it off; each click is written to the
        ' file at once.
        Click("m_KeepOnTopMenuItem")
        Assert.False(StoredSettings.GetBoolean("KeepWindowOnTop", True))
        Assert.False(m_Program.OnUI(Function() Panel.TopMost OrElse m_Program.TrayItem("m_KeepOnTopMenuItem").Checked))
        Click("m_KeepOnTopMenuItem")
        Assert.True(StoredSettings.GetBoolean("KeepWindowOnTop", False))
        Assert.True(m_Program.OnUI(Function() Panel.TopMost AndAlso m_Program.TrayItem("m_KeepOnTopMenuItem").Checked))

        ' The Mini panel's place and size are taken before the switch, to compare with the Large
        ' panel and with what is saved.
        Dim MiniPlace As Point = m_Program.OnUI(Function() Panel.Location)
        Dim MiniSize As Size = m_Program.OnUI(Function() Panel.Size)
        Click("m_ControlPanelTypeLargeMenuItem")
        Assert.Equal("Large", StoredSettings.GetString("ControlPanelType", ""))
        Assert.IsType(Of ControlPanelLarge)(Panel)
        ' The Large panel must be over 1.4 times the Mini's width and its display over 0.65 of
        ' that; for a Mini 300 wide, the Large needs over 420 and its display over 273.
        Assert.True(m_Program.OnUI(Function() Panel.Visible AndAlso Panel.Width > MiniSize.Width * 1.4 AndAlso Panel.MatrixControl.Width > 1.4 * MiniSize.Width * 0.65))
        Assert.True(ShowsOnDisplay("    DISCONNECTED    "))

        m_Program.OnUI(Sub()
                           ' Closing the panel saves its place under the Large keys, while the
                           ' Mini keys keep the Mini's own place.
                           Panel.Location = New Point(120, 130)
                           Panel.Close()
                       End Sub)
        Assert.Equal(120, StoredSettings.GetInt32("LargeControlPanelLocationX", -1))
        Assert.Equal(130, StoredSettings.GetInt32("LargeControlPanelLocationY", -1))
        Assert.Equal(MiniPlace.X, StoredSettings.GetInt32("MiniControlPanelLocationX", -1))
        Assert.Equal(MiniPlace.Y, StoredSettings.GetInt32("MiniControlPanelLocationY", -1))

        ' The tray's double-click opens the Large panel where it was left.
        ShowPanel()
        Assert.IsType(Of ControlPanelLarge)(Panel)
        Assert.Equal(New Point(120, 130), m_Program.OnUI(Function() Panel.Location))

        ' Switching back shows the Mini at its own saved place and moves the check mark to Mini.
        Click("m_ControlPanelTypeMiniMenuItem")
        Assert.IsType(Of ControlPanelMini)(Panel)
        Assert.Equal(MiniPlace, m_Program.OnUI(Function() Panel.Location))
        Assert.True(m_Program.OnUI(Function() m_Program.TrayItem("m_ControlPanelTypeMiniMenuItem").Checked AndAlso Not m_Program.TrayItem("m_ControlPanelTypeLargeMenuItem").Checked))
    End Sub

    <Fact>
    Public Sub ConnectShowsDisconnectedWhenThePortCannotOpenThenPowerIsOff()
        ShowPanel()
        ' Connect runs with no amplifier on the port.
        Click("m_ConnectMenuItem")
        ' Straight after the click the display still shows DISCONNECTED; WaitFor then polls until
        ' POWER IS OFF appears.
        Assert.True(ShowsOnDisplay("    DISCONNECTED    "))
        SessionFixture.WaitFor(Function() ShowsOnDisplay("    POWER IS OFF    "))
        ' While connected, the tray's Disconnect is enabled and Connect is not, and the panel's
        ' On/Off button and Disconnect item are enabled.
        Assert.True(m_Program.OnUI(Function() m_Program.TrayItem("m_DisconnectMenuItem").Enabled AndAlso Not m_Program.TrayItem("m_ConnectMenuItem").Enabled))
        Assert.True(m_Program.OnUI(Function() Panel.cmdOnOff.Enabled AndAlso Panel.DisconnectToolStripMenuItem.Enabled))
        Click("m_DisconnectMenuItem")
        ' After Disconnect, the state manager's UI state enables Connect again.
        Assert.True(m_Program.Session.StateManager.UIState.ConnectEnabled)
    End Sub

    <Fact>
    Public Sub AmplifierReportsReachTheDisplayLampsAndMeters()
        Dim Connection As VELDANIA2000Connection = ConnectAmplifier()
        Receive(Connection, "U" & ChrW(8) & ChrW(4))
        Receive(Connection, "I5")
        ' The readings reach the panel off its UI thread, and the meters are redrawn on that thread.
        Dim UIThreadId As Integer = m_Program.OnUI(Function() Threading.Thread.CurrentThread.ManagedThreadId)
        ' A ConcurrentBag is used because the test cannot assume which thread raises Invalidated.
        Dim RedrawnOn As New Concurrent.ConcurrentBag(Of Integer)
        m_Program.OnUI(Sub() AddHandler Panel.meterForwardPower.Invalidated, Sub(s, e) RedrawnOn.Add(Threading.Thread.CurrentThread.ManagedThreadId))
        ' These bytes go to DecodeMessages directly rather than through Receive, so no framing is
        ' added around them.
        Connection.DecodeMessages(New Byte() {&H88, &HA4})
        SessionFixture.WaitFor(Function() m_Program.OnUI(Function() Panel.ledOperate.State = LedStatus.On AndAlso Panel.ledProtection.State = LedStatus.On AndAlso
                                                                    Panel.ledHeater.State = LedStatus.On AndAlso Panel.ledStandby.State = LedStatus.Off AndAlso Panel.ledPower.State = LedStatus.On AndAlso
                                                                    Panel.meterForwardPower.Level = 8 AndAlso Panel.meterReflectedPower.Level = 4))
        ' Every redraw came from the UI thread; an empty bag would also fail, so at least one
        ' redraw is required.
        Assert.Equal({UIThreadId}, RedrawnOn.Distinct)
        ' Both lines are compared as whole LED patterns, so every character, the symbols included,
        ' must match.
        SessionFixture.WaitFor(Function() ShowsOnDisplay("£C¬¬¬¬¬________ STBY", "13.700-13.800 A3 USR"))
    End Sub

    <Fact>
    Public Sub AnErrorShowsCentredUntilOprStbIsPressed()
        Dim Connection As VELDANIA2000Connection = ConnectAmplifier()
        Receive(Connection, "E0500")
        Receive(Connection, "I2")
        ' The error text fills both lines, each centred in 20 characters.
        SessionFixture.WaitFor(Function() ShowsOnDisplay("    LINE VOLTAGE    ", "      TOO HIGH      "))
        m_Program.OnUI(Sub() Panel.cmdOperateStandby.PerformClick())
        ' Pressing Opr/Stb clears the error but leaves the power state Connected.
        Assert.Equal(Framework.Hardware.PowerState.Connected, m_Program.Session.StateManager.State.PowerState)
        ' After the next status reply the display returns to its normal two lines.
        Receive(Connection, "I2")
        SessionFixture.WaitFor(Function() ShowsOnDisplay("£C¬¬___________ STBY", "13.700-13.800 A3 USR"))
    End Sub

    <Fact>
    Public Sub MeasurementChosenOnTheCmdMenuShowsOnLinesThreeAndFour()
        Dim Connection As VELDANIA2000Connection = ConnectAmplifier()
        ' The Start Measurement item is enabled only once the connection is ready, so the test
        ' waits for it before choosing the metrics.
        SessionFixture.WaitFor(Function() m_Program.OnUI(Function() Panel.StartMeasurementToolStripMenuItem.Enabled))
        m_Program.OnUI(Sub()
                           ' The metric items are found by their keys in the drop-down lists.
                           Panel.MetricAToolStripMenuItem.DropDownItems("HV").PerformClick()
                           Panel.MetricBToolStripMenuItem.DropDownItems("VSWR").PerformClick()
                           Panel.StartMeasurementToolStripMenuItem.PerformClick()
                       End Sub)
        ' Measuring is set in the state manager as soon as Start is clicked, before any
        ' measurement reply.
        Assert.True(m_Program.Session.StateManager.State.IsMeasuring)
        Receive(Connection, "l;4")
        Receive(Connection, "z2814")
        Receive(Connection, "I5")
        ' Lines three and four hold two columns of 10 characters, each starting after one space: "
        ' HV" then 8 spaces puts VSWR at character 11, and the line is padded to 20.
        SessionFixture.WaitFor(Function() ShowsOnDisplay("£C¬¬¬¬¬________ STBY", "13.700-13.800 A3 USR", " HV        VSWR     ", " 2.88kV    1.50     "))
        Assert.True(m_Program.OnUI(Function() DirectCast(Panel.MetricAToolStripMenuItem.DropDownItems("HV"), ToolStripMenuItem).Checked))

        m_Program.OnUI(Sub() Panel.StopMeasurementToolStripMenuItem.PerformClick())
        Assert.False(m_Program.Session.StateManager.State.IsMeasuring)
    End Sub

    <Fact>
    Public Sub OffAsksForConfirmationFirst()
        ConnectAmplifier()
        SessionFixture.WaitFor(Function() m_Program.OnUI(Function() Panel.cmdOnOff.Enabled))
        ' BeginOnUI is needed because the confirmation is modal; it is then found by its caption.
        m_Program.BeginOnUI(Sub() Panel.cmdOnOff.PerformClick())
        Dim Question As Form = m_Program.WaitForForm(Of Form)("Turn Off VELDANIA2000A")
        ' Closing the box without answering Yes leaves the power state Connected.
        m_Program.OnUI(Sub() Question.Close())
        Assert.Equal(Framework.Hardware.PowerState.Connected, m_Program.Session.StateManager.State.PowerState)
    End Sub

    <Fact>
    Public Sub AllowingRemoteConnectionsServesTheStateManagerToAClient()
        ' Port 18873 must match the network port saved below.
        Dim Address As New EndpointAddress("net.tcp://localhost:18873/VELDANIA2000StateManager")
        ' With nothing listening yet the client gets Nothing, for Session to offer Retry Connection.
        Assert.Null(StateManagerRemotableWrapper.ConnectStateManagerWrapper(New NetTcpBinding(), Address))
        ' Saving with Allow Remote Connections checked starts the host, which is then kept in the
        ' Session's m_WCFHost field.
        SaveConfiguration(Sub(Shown)
                              Shown.chkAllowRemoteConnections.Checked = True
                              Shown.txtNetworkPort.Text = "18873"
                          End Sub)
        ' The host starts after the dialog has closed, so the test polls the field until it is
        ' set.
        SessionFixture.WaitFor(Function() m_Program.Get("m_WCFHost") IsNot Nothing)

        ' A client connects as Session does in Remote mode.
        Dim Client As StateManagerRemotableWrapper = StateManagerRemotableWrapper.ConnectStateManagerWrapper(New NetTcpBinding(), Address)
        Assert.NotNull(Client)
        ' Mono's WCF breaks the channel at the server's first change notification (README), so the
        ' client here reads and drives the server without one.
        Dim Server As StateManagerRemotableWrapper = m_Program.Session.StateManager
        ' Values read by the client over the channel must equal the server's own.
        Assert.Equal(Server.State.DisplayLine1, Client.State.DisplayLine1)
        Assert.Equal(Server.COMPort, Client.COMPort)
        Client.SetMetricA(MeasurementMetricType.VSWR)
        ' The client's call changes the server's state, and the test waits until the server shows
        ' it.
        SessionFixture.WaitFor(Function() Server.State.MetricA = MeasurementMetricType.VSWR)
        Assert.Equal(MeasurementMetricType.VSWR, Client.State.MetricA)
        ' Under Mono closing the channel waits for its timeout (README), so the client aborts it.
        CType(Client.Proxy, ICommunicationObject).Abort()

        ' Taking Allow Remote Connections off stops the server.
        SaveConfiguration(Sub(Shown) Shown.chkAllowRemoteConnections.Checked = False)
        ' Once remote connections are turned off, the field is cleared and connecting returns
        ' Nothing again.
        SessionFixture.WaitFor(Function() m_Program.Get("m_WCFHost") Is Nothing)
        Assert.Null(StateManagerRemotableWrapper.ConnectStateManagerWrapper(New NetTcpBinding(), Address))
    End Sub

End Class
