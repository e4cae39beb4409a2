Imports System.Windows.Forms
Imports IxroLix.Framework.Hardware.Remoting
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports IxroLix.Configuration
Imports System.Threading
Imports System.Drawing

''' <summary>
''' This class represents a session with the system tray, windows forms, threading model etc.
''' </summary>
''' <remarks>There can only be one Session instance in existence at any one time.  There is
''' also a cooperative single instance check based on a Semaphore.</remarks>
Friend Class Session
    Implements IDisposable

    ' This class is a singleton since there is only one session
    Private Shared m_Singleton As Session

    ' VELDANIA interface management object
    Private WithEvents m_StateManager As StateManagerRemotableWrapper

    ' Windows Forms bits and pieces
    Private WithEvents m_TrayIcon As NotifyIcon
    Private m_AppContext As ApplicationContext

    ' Menu bits and pieces
    Private m_ContextMenu As ContextMenu

    ' Control panel (an instance of the form)
    Private WithEvents m_ControlPanel As Form
    Private m_CurrentControlPanelType As String

    ' Menu items
    Private WithEvents m_RetryConnection As MenuItem
    Private WithEvents m_AboutMenuItem As MenuItem
    Private WithEvents m_ConfigurationMenuItem As MenuItem
    Private WithEvents m_ExitMenuItem As MenuItem
    Private WithEvents m_ConnectMenuItem As MenuItem
    Private WithEvents m_DisconnectMenuItem As MenuItem
    Private WithEvents m_KeepOnTopMenuItem As MenuItem
    Private WithEvents m_ControlPanelTypeMenuItem As MenuItem
    Private WithEvents m_ControlPanelTypeLargeMenuItem As MenuItem
    Private WithEvents m_ControlPanelTypeMiniMenuItem As MenuItem

    ' Instance id (used to name the single instance semaphore)
    Private m_SemaphoreID As String

    ' Max number of sessions (1 instance) and the global semaphore object that synchronizes numbers of instances
    Private Const MAX_SESSION_INSTANCES As Integer = 1
    Private SingleInstanceSemaphore As Semaphore = Nothing

    ' WCF server for allowing instances on other PCs to use this PC
    Private WithEvents m_WCFHost As ServiceModel.ServiceHost

    Private Sub New()
    End Sub


    Public Shared Function GetSession() As Session
        ' Try to load the singleton
        ' Do we already have a Session in memory?
        If (m_Singleton Is Nothing) Then
            m_Singleton = New Session()
        End If

        ' Return the singleton
        Return m_Singleton
    End Function

    Public ReadOnly Property StateManager() As StateManagerRemotableWrapper
        Get
            Return Me.m_StateManager
        End Get
    End Property

    Public Sub Run()
        ' Attach the global exception and error handlers if required
        IxroLix.Framework.ErrorManagement.GlobalHandlers.HookErrorHandling("support@director.example", My.Application.Info.Version.ToString(), "VELDANIA Director")

        ' Generate an instance id and a full name for the global semaphore object
        Dim instanceID As String = GetApplicationInstanceID(System.Reflection.Assembly.GetCallingAssembly)
        Me.m_SemaphoreID = instanceID & "Map"
        Dim kernelNamespace As String = "Local"
        Dim instanceName As String = String.Format("{0}\{1}{2}", kernelNamespace, Me.m_SemaphoreID, Environment.UserName)

        ' Start searching for multiple instances
        Dim SessionExists As Boolean = True

        ' Try to open the existing Semaphore.  This will fail on the first instance with the 
        ' exception Threading.WaitHandleCannotBeOpenedException
        Try
            SingleInstanceSemaphore = Semaphore.OpenExisting(instanceName)
        Catch ex As System.Threading.WaitHandleCannotBeOpenedException
            ' Attempt to open the Semaphore failed - no existing Semaphore exists and we are the only instance
            SessionExists = False
        End Try
        ' Check to see if this is the first instance
        If Not SessionExists Then
            ' The Semaphore does not exist so create it allowing a maximum of MAX_SESSION_INSTANCES
            SingleInstanceSemaphore = New Semaphore(0, MAX_SESSION_INSTANCES, instanceName)
        Else
            MsgBox("Another instance of VELDANIA Director is already running", MsgBoxStyle.Information, "Already Running...")
        End If

        ' If the instance is the second then allow control to drop through to closedown
        If SessionExists Then
            ' Detach the global exception and error handlers
            IxroLix.Framework.ErrorManagement.GlobalHandlers.UnhookErrorHandling()
            Exit Sub
        End If

        ' Configure the System tray icon and show it (in the system tray)
        Dim TimeStart As DateTime = Now
        Dim SplashScreen As SplashScreen = Nothing
        Try
            SplashScreen = New IxroLix.SplashScreen
            SplashScreen.Show()
            Application.DoEvents()

            Me.m_ContextMenu = New ContextMenu()

            Me.m_AboutMenuItem = New MenuItem("&About...")
            Me.m_ConfigurationMenuItem = New MenuItem("&Configuration...")
            Me.m_ExitMenuItem = New MenuItem("E&xit")
            Me.m_ConnectMenuItem = New MenuItem("Connect")
            Me.m_DisconnectMenuItem = New MenuItem("Disconnect")
            Me.m_KeepOnTopMenuItem = New MenuItem("Keep on top")
            Me.m_ControlPanelTypeMenuItem = New MenuItem("Control Panel Type")
            Me.m_RetryConnection = New MenuItem("&Retry Connection")

            Me.m_ControlPanelTypeLargeMenuItem = New MenuItem("Large")
            Me.m_ControlPanelTypeMiniMenuItem = New MenuItem("Mini")
            Me.m_ControlPanelTypeMenuItem.MenuItems.Add(Me.m_ControlPanelTypeLargeMenuItem)
            Me.m_ControlPanelTypeMenuItem.MenuItems.Add(Me.m_ControlPanelTypeMiniMenuItem)
            SetControlPanelMenuChecked(SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType, True)
            Me.m_KeepOnTopMenuItem.Checked = SystemConfiguration.Instance.VELDANIAConfiguration.KeepWindowOnTop

            Me.m_TrayIcon = New NotifyIcon()
            Me.m_TrayIcon.Text = "VELDANIA Director"
            Me.m_TrayIcon.Icon = My.Resources.VELDANIA_Director
            Me.m_TrayIcon.Visible = True

            Do
                If Now.Subtract(TimeStart).TotalSeconds > 2 Then
                    Exit Do
                End If
                System.Windows.Forms.Application.DoEvents()
            Loop

            SplashScreen.Close()
        Finally
            If Not SplashScreen Is Nothing Then
                If Not SplashScreen.IsDisposed Then
                    SplashScreen.Dispose()
                End If
            End If
        End Try

        ' Configure the state manager (in or out, depending on how we have been configured)
        ' and show the control panel if this option is configured
        Me.CreateStateManager()

        ' Have we run before now?  If we havn't then prompt the user that they should probably set the COM port
        If Not SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then
            If SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort = "" Then
                If MsgBox("You have not yet selected the COM port to which the VELDANIA2000A is connected, would you like to do this now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Warning") = MsgBoxResult.Yes Then
                    Me.ShowConfiguration()
                End If
                If SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort = "" Then
                    MsgBox("You can select the COM port later by choosing 'Configuration...' from the menu when right clicking on the VELDANIA Director icon in the system tray", MsgBoxStyle.Information, "VELDANIA Director")
                End If
            End If
        End If

        If SystemConfiguration.Instance.VELDANIAConfiguration.ShowControlPanelOnStartup Then
            Me.ShowControlPanel()
        End If

        ' Create an Application context for the Application.Run call below (so that the app doesnt exit)
        Me.m_AppContext = New ApplicationContext()

        ' Run the application
        Application.Run(Me.m_AppContext)

        ' Stop the WCF server
        Me.StopWCFServer()

        ' Remove the icon from the system tray
        Me.m_TrayIcon.Dispose()
        Me.m_TrayIcon = Nothing

        ' Remove the app context
        Me.m_AppContext.Dispose()
        Me.m_AppContext = Nothing

        ' Detach the global exception and error handlers
        IxroLix.Framework.ErrorManagement.GlobalHandlers.UnhookErrorHandling()
    End Sub

    Private Sub DestroyStateManager()
        ' Close the WCF server down
        Me.StopWCFServer()

        ' Close the control panel down
        If Not Me.m_ControlPanel Is Nothing Then
            If SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType <> Me.m_CurrentControlPanelType Then
                Me.m_ControlPanel.Close()
                ' A shown panel's FormClosed has already disposed of it and cleared the field.
                If Not Me.m_ControlPanel Is Nothing Then Me.m_ControlPanel.Dispose()
                Me.m_ControlPanel = Nothing
            End If
        End If

        ' Close and destroy the state manager
        If Not Me.m_StateManager Is Nothing Then
            Me.m_StateManager.CloseRemoteConnection()
            Me.m_StateManager = Nothing
        End If

        ' Setup the basic context menu
        Me.SetNoStateManagerContextMenu()
    End Sub

    Private Sub CreateStateManager()
        ' Create the state manager (either in or out of proc) 
        If SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then
            Me.m_TrayIcon.ShowBalloonTip(2000, "Connecting...", "Attempting to connect to remote instance", ToolTipIcon.Info)

            ' Create the address
            Dim Endpoint As String
            Select Case SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod

                Case "TCP"
                    Endpoint = "net.tcp://"
                Case "HTTP"
                    Endpoint = "http://"
                Case Else
                    Endpoint = "net.tcp://"
            End Select
            Endpoint &= SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionAddress & ":"
            Endpoint &= SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort.ToString()
            Endpoint &= "/VELDANIA2000StateManager"

            Dim WCFBinding As System.ServiceModel.Channels.Binding
            Select Case SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod
                Case "TCP"
                    WCFBinding = New NetTcpBinding()
                Case "HTTP"
                    WCFBinding = New WSDualHttpBinding()
                Case Else
                    WCFBinding = New NetTcpBinding()
            End Select

            ' Try and connect to remoting EndPoint
            Me.m_StateManager = StateManagerRemotableWrapper.ConnectStateManagerWrapper(WCFBinding, New EndpointAddress(Endpoint))
            If Not Me.m_StateManager Is Nothing Then
                Me.m_TrayIcon.ShowBalloonTip(2000, "Connected", "A connection has been established to the remote instance", ToolTipIcon.Info)
            End If
        Else
            Me.m_StateManager = StateManagerRemotableWrapper.CreateStateManagerWrapper(SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort, SystemConfiguration.Instance.VELDANIAConfiguration.SupportsRemotePowerOn, SystemConfiguration.Instance.VELDANIAConfiguration.DetermineOperateModeOnConnection, CType(SystemConfiguration.Instance.VELDANIAConfiguration.RemotePowerOnMechanism, IxroLix.Framework.Hardware.RemotePowerOnSystem))
        End If

        ' Notify the user of an error
        If Me.m_StateManager Is Nothing Then

            ' Pop the balloon tip up
            Me.m_TrayIcon.ShowBalloonTip(5000, "Error connecting to VELDANIA Director remote instance", "A problem occured while connecting to the remote instance of VELDANIA Director" & vbCrLf & vbCrLf &
                "Please check that the configuration is correct and retry the connection", ToolTipIcon.Error)

            'Set up the menu bits and menu
            Me.SetNoStateManagerContextMenu()
        Else

            'Create the menus and menu items
            Me.SetNormalContextMenu()

            If Not Me.m_StateManager Is Nothing Then
                If Not Me.m_StateManager.State.CanConnect Then
                    Me.m_ConnectMenuItem.Enabled = False
                Else
                    If Not Me.m_StateManager.COMPortOpen Then
                        Me.m_ConnectMenuItem.Enabled = True
                    End If
                End If

                ' Are we in a position to be able to Disconnect in our current state?
                Me.m_DisconnectMenuItem.Enabled = Me.m_StateManager.UIState.DisconnectEnabled
            End If

            ' Test to see if the WCF server should be started
            If Not SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection And SystemConfiguration.Instance.VELDANIAConfiguration.AllowRemoteConnections Then
                Me.StartWCFServer()
            End If
        End If
    End Sub

    Private Sub SetNormalContextMenu()
        ' Detach the context menu from the tray icon
        Me.m_TrayIcon.ContextMenu = Nothing
        Me.m_ContextMenu.MenuItems.Clear()
        Me.m_ContextMenu.MenuItems.Add(Me.m_ConfigurationMenuItem)
        Me.m_ContextMenu.MenuItems.Add(Me.m_ControlPanelTypeMenuItem)
        Me.m_ContextMenu.MenuItems.Add(Me.m_KeepOnTopMenuItem)
        Me.m_ContextMenu.MenuItems.Add("-")
        Me.m_ContextMenu.MenuItems.Add(Me.m_ConnectMenuItem)
        Me.m_ContextMenu.MenuItems.Add(Me.m_DisconnectMenuItem)
        Me.m_ContextMenu.MenuItems.Add("-")
        Me.m_ContextMenu.MenuItems.Add(Me.m_AboutMenuItem)
        Me.m_ContextMenu.MenuItems.Add("-")
        Me.m_ContextMenu.MenuItems.Add(Me.m_ExitMenuItem)

        ' Attach the new menu
        Me.m_TrayIcon.ContextMenu = Me.m_ContextMenu

    End Sub

    Private Sub SetNoStateManagerContextMenu()
        ' Setup the basic context menu
        ' Detach the context menu from the tray icon
        Me.m_TrayIcon.ContextMenu = Nothing
        Me.m_ContextMenu.MenuItems.Clear()
        Me.m_ContextMenu.MenuItems.Add(Me.m_ConfigurationMenuItem)
        Me.m_ContextMenu.MenuItems.Add("-")
        Me.m_ContextMenu.MenuItems.Add(Me.m_RetryConnection)
        Me.m_ContextMenu.MenuItems.Add("-")
        Me.m_ContextMenu.MenuItems.Add(Me.m_ExitMenuItem)

        ' Attach the new menu
        Me.m_TrayIcon.ContextMenu = Me.m_ContextMenu
    End Sub

    Private Sub StopWCFServer()
        If Not Me.m_WCFHost Is Nothing Then

            ' Stop the host (a faulted host can only be aborted)
            If Me.m_WCFHost.State = CommunicationState.Faulted Then Me.m_WCFHost.Abort() Else Me.m_WCFHost.Close()
            Me.m_WCFHost = Nothing

            ' Notify the user
            Me.m_TrayIcon.ShowBalloonTip(2000, "Remote server stopped", "VELDANIA Director server is stopped", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub StartWCFServer()
        ' Stop the current running server, if any
        Me.StopWCFServer()

        ' Create the endpoint address
        Dim EndPoint As String
        Select Case SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod
            Case "TCP"
                EndPoint = "net.tcp://"
            Case "HTTP"
                EndPoint = "http://"
            Case Else
                EndPoint = "net.tcp://"
        End Select
        EndPoint &= "localhost:"
        EndPoint &= SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort.ToString()

        ' The bindings' default security, as the client uses: callers are authenticated with their
        ' Windows account and the messages are signed and encrypted.
        Dim WCFBinding As ServiceModel.Channels.Binding
        Select Case SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod
            Case "TCP"
                WCFBinding = New NetTcpBinding()
            Case "HTTP"
                WCFBinding = New WSDualHttpBinding()
            Case Else
                WCFBinding = New NetTcpBinding()
        End Select

        Me.m_WCFHost = New ServiceHost(Me.m_StateManager.Proxy, New Uri() {New Uri(EndPoint)})
        Me.m_WCFHost.AddServiceEndpoint(GetType(IStateManager), WCFBinding, "VELDANIA2000StateManager")
        Me.m_WCFHost.Open()

        ' Notify the current user that the server is restarting
        Me.m_TrayIcon.ShowBalloonTip(2000, "Remote server now running", "VELDANIA Director server is now running", ToolTipIcon.Info)
    End Sub

    Public Sub ShowConfiguration()
        Using ConfigurationDialog As New ConfigurationDialog
            ' Store settings to spot if a reconfiguration of the remoting system is required 
            Dim StoredUseRemoteConnection As Boolean = SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection
            Dim StoredRemoteConnectionPort As Integer = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort
            Dim StoredRemoteConnectionAddress As String = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionAddress
            Dim StoredRemoteConnectionMethod As String = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod

            If ConfigurationDialog.ShowDialog = Windows.Forms.DialogResult.OK Then

                ' Test to see if we need to change the connection type
                If Not StoredUseRemoteConnection = SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then

                    ' Test what type we are moving to
                    If SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then

                        ' Move from local connection to remote connection
                        ' Destroy the state manager
                        Me.DestroyStateManager()
                        Me.m_TrayIcon.ContextMenu = Nothing

                        ' The state manager has been destroyed.  Check for remote connection type
                        ' and configure the state manager as appropriate
                        Me.CreateStateManager()
                    Else

                        ' Move from remote connection to local connection
                        ' Destroy the state manager
                        Me.DestroyStateManager()

                        ' Now create the state manager
                        Me.CreateStateManager()
                    End If

                Else

                    ' Now test that if we are still in remote connection mode that the parameters havent changed
                    ' and that if they have a reconnect is attempted
                    If SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then
                        ' We're remote (new and old)
                        If Not StoredRemoteConnectionPort = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort Or Not (StoredRemoteConnectionAddress = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionAddress) Or Not (StoredRemoteConnectionMethod = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod) Then
                            ' Some bit of it changed
                            ' Close and destroy the state manager
                            Me.DestroyStateManager()
                            ' Hide the tray icon menu
                            Me.m_TrayIcon.ContextMenu = Nothing
                            ' Create the state manager
                            Me.CreateStateManager()
                        End If
                    Else
                        ' We're local (new and old)
                        Dim RestartNeeded As Boolean = False
                        ' Test if remote connections are allowed
                        If SystemConfiguration.Instance.VELDANIAConfiguration.AllowRemoteConnections Then
                            ' We are configured to run a WCF server
                            RestartNeeded = True
                        End If
                        ' Test if some of the WCF connection parameters have changed
                        If Not StoredRemoteConnectionMethod = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionMethod Or Not StoredRemoteConnectionPort = SystemConfiguration.Instance.VELDANIAConfiguration.RemoteConnectionPort Then
                            ' The WCF connection parameters changed
                            RestartNeeded = True
                        End If
                        ' Based on our checks - is a restart of the remote connection required?
                        If RestartNeeded And SystemConfiguration.Instance.VELDANIAConfiguration.AllowRemoteConnections Then
                            ' Restart the WCF server - deliberately dont call DestroyStateManager since this
                            ' can generate a channel fault triggering our code to restart - leading to a non-visible
                            ' connect and disconnect
                            Me.StartWCFServer()
                        Else
                            ' Remote connections are not allowed: stop the server, if one is running
                            Me.StopWCFServer()
                        End If
                    End If
                End If

                ' Now we need to configure the connection settings into the state manager
                If Not SystemConfiguration.Instance.VELDANIAConfiguration.UseRemoteConnection Then
                    ' Set the new COM port
                    Me.m_StateManager.COMPort = SystemConfiguration.Instance.VELDANIAConfiguration.VELDANIA2000COMPort
                End If
            End If
        End Using
    End Sub

    <System.Security.SecurityCritical()> _
    Private Shared Function GetApplicationInstanceID(ByVal Entry As System.Reflection.Assembly) As String
        ' The purpose of this routine is to return a unique ID for this application instance
        ' This consists of the GUID assigned to the application's assembly (its Guid attribute), plus a
        ' truncated version, major.minor only, of the version number of the startup assembly

        ' We need to perform a permission assertion since we typically dont have access
        ' to this information in a medium trust situation, part of the reason for this
        ' is to determine the single instance of the application - one app per app
        Dim PermSet As New System.Security.PermissionSet(System.Security.Permissions.PermissionState.None)
        PermSet.AddPermission(New System.Security.Permissions.FileIOPermission(System.Security.Permissions.PermissionState.Unrestricted))
        PermSet.AddPermission(New System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode))
        PermSet.Assert()

        ' Now do the work we needed to
        Dim ID As New System.Guid(CType(Attribute.GetCustomAttribute(Entry, GetType(System.Runtime.InteropServices.GuidAttribute)), System.Runtime.InteropServices.GuidAttribute).Value)
        Dim Full As String
        Dim Major As String
        Dim Minor As String

        Dim VersionInfo() As String = Entry.GetName.Version.ToString.Split(".")
        Full = ID.ToString()
        Major = VersionInfo(0)
        Minor = VersionInfo(1)

        ' Revert the security assertion
        System.Security.PermissionSet.RevertAssert()

        ' Return the value
        Return Full & Major & "." & Minor
    End Function

    Private Sub m_AboutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_AboutMenuItem.Click
        Using AboutDialog As New IxroLix.AboutDialog
            AboutDialog.ShowDialog()
        End Using

    End Sub

    Private Sub m_ConfigurationMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ConfigurationMenuItem.Click
        Me.ShowConfiguration()
    End Sub

    Private Sub m_ExitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ExitMenuItem.Click
        ' Close the control panel
        If Not Me.m_ControlPanel Is Nothing Then
            Me.m_ControlPanel.Close()
        End If

        ' Disconnect the link with the main process and its state manager, if its active
        If Not Me.m_StateManager Is Nothing Then
            Me.m_StateManager.Disconnect()
        End If

        ' Shutdown the application by effectively quitting the message loop
        Me.m_AppContext.ExitThread()
    End Sub

    Private Sub m_StateManager_ChannelFault(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_StateManager.ChannelFault
        ' This is generated only where remoting is used
        ' What we do here is we just notify the user and destroy the state manager - awaiting the user to reconnect

        ' Pop the balloon tip up
        Me.m_TrayIcon.ShowBalloonTip(2000, "Remote Connection Lost", "The connection to the remote instance has been lost", ToolTipIcon.Error)

        ' Close and destroy the state manager
        Me.DestroyStateManager()
    End Sub

    Private Sub m_StateManager_StateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_StateManager.StateChanged
        ' The state has changed, so rebuild the available menu items

        ' Can we go to a standby state?
        If Not Me.m_StateManager.State.CanConnect Then
            Me.m_ConnectMenuItem.Enabled = False
        Else
            If Not Me.m_StateManager.COMPortOpen Then
                Me.m_ConnectMenuItem.Enabled = True
            End If
        End If

        ' Are we in a position to be able to Connect in our current state?
        Me.m_ConnectMenuItem.Enabled = Me.m_StateManager.UIState.ConnectEnabled

        ' Are we in a position to be able to Disconnect in our current state?
        Me.m_DisconnectMenuItem.Enabled = Me.m_StateManager.UIState.DisconnectEnabled
        Application.DoEvents()
    End Sub

    Private Sub m_TrayIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_TrayIcon.MouseDoubleClick
        ' Double click on icon to show the VELDANIA status window
        If Me.m_StateManager Is Nothing Then
            If MsgBox("VELDANIA Director is not currently connected to the remote instance, would you like to connect now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Connect?") = MsgBoxResult.Yes Then
                Me.CreateStateManager()
            End If
        End If

        Me.ShowControlPanel()
    End Sub

    Private Sub m_KeepOnTopMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_KeepOnTopMenuItem.Click
        ' Set the keep on top option and save it
        If SystemConfiguration.Instance.VELDANIAConfiguration.KeepWindowOnTop Then
            SystemConfiguration.Instance.VELDANIAConfiguration.KeepWindowOnTop = False
            SystemConfiguration.Instance.VELDANIAConfiguration.Save()
            Me.m_KeepOnTopMenuItem.Checked = False
        Else
            SystemConfiguration.Instance.VELDANIAConfiguration.KeepWindowOnTop = True
            SystemConfiguration.Instance.VELDANIAConfiguration.Save()
            Me.m_KeepOnTopMenuItem.Checked = True
        End If
        ' Are we actually running a control panel 
        If Not Me.m_ControlPanel Is Nothing Then
            Me.m_ControlPanel.TopMost = SystemConfiguration.Instance.VELDANIAConfiguration.KeepWindowOnTop
        End If
    End Sub

    Private Sub m_ConnectMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ConnectMenuItem.Click
        Me.m_StateManager.Connect()
    End Sub

    Private Sub m_DisconnectMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_DisconnectMenuItem.Click
        Me.m_StateManager.Disconnect()
    End Sub

    Private Sub m_WCFHost_Faulted(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_WCFHost.Faulted
        ' Since something has happened restart the WCF server
        Me.StartWCFServer()
    End Sub

    Private Sub m_RetryConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_RetryConnection.Click
        ' Retry the connection
        Me.CreateStateManager()
    End Sub

    Private Sub m_ControlPanelTypeLargeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_ControlPanelTypeLargeMenuItem.Click
        ' Change the type of control panel
        Me.ChangeControlPanelType("Large")
    End Sub

    Private Sub m_ControlPanelTypeMiniMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_ControlPanelTypeMiniMenuItem.Click
        ' Change the type of control panel
        Me.ChangeControlPanelType("Mini")
    End Sub

    Private Sub m_ControlPanel_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles m_ControlPanel.FormClosed
        If Not Me.m_ControlPanel Is Nothing Then
            Me.m_ControlPanel.Dispose()
            Me.m_ControlPanel = Nothing
        End If
    End Sub

    Private Shared Function IsVisibleOnAnyScreen(ByVal rect As Rectangle) As Boolean
        ' Test a rectangle representing a location/size of a window to see if it is visible
        ' based on any of the screens currently connected to this PC
        For Each CurrentScreen As Screen In System.Windows.Forms.Screen.AllScreens
            If CurrentScreen.WorkingArea.IntersectsWith(rect) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub ChangeControlPanelType(ByVal NewType As String)
        Dim WasVisible As Boolean = False

        If Not Me.m_ControlPanel Is Nothing Then
            WasVisible = Me.m_ControlPanel.Visible
            Me.m_ControlPanel.Close()
        End If

        Me.SetControlPanelMenuChecked(SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType, False)
        SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType = NewType
        SystemConfiguration.Instance.VELDANIAConfiguration.Save()
        Me.SetControlPanelMenuChecked(SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType, True)

        If WasVisible Then
            Me.ShowControlPanel()
        End If
    End Sub

    Private Sub SetControlPanelMenuChecked(ByVal ControlPanelType As String, ByVal State As Boolean)
        Select Case ControlPanelType
            Case "Large"
                Me.m_ControlPanelTypeLargeMenuItem.Checked = State
            Case "Mini"
                Me.m_ControlPanelTypeMiniMenuItem.Checked = State
        End Select
    End Sub

    Private Sub ShowControlPanel()
        If Me.m_StateManager Is Nothing Then
            Exit Sub
        End If

        ' Try to close the control panel if its open and if the control panel type has changed
        ' since the control panel was created
        If Not Me.m_ControlPanel Is Nothing Then
            If SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType <> Me.m_CurrentControlPanelType Then
                Me.m_ControlPanel.Close()
            End If
        End If

        ' Show the control panel (create it if there is none)
        If Me.m_ControlPanel Is Nothing Then
            ' First time - Create the control panel
            Dim X As Integer = -1
            Dim Y As Integer = -1
            Select Case SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType
                Case "Large"
                    X = SystemConfiguration.Instance.VELDANIAConfiguration.LargeControlPanelLocationX
                    Y = SystemConfiguration.Instance.VELDANIAConfiguration.LargeControlPanelLocationY
                    Me.m_ControlPanel = New IxroLix.ControlPanelLarge()
                Case "Mini"
                    X = SystemConfiguration.Instance.VELDANIAConfiguration.MiniControlPanelLocationX
                    Y = SystemConfiguration.Instance.VELDANIAConfiguration.MiniControlPanelLocationY
                    Me.m_ControlPanel = New IxroLix.ControlPanelMini()
            End Select
            Me.m_CurrentControlPanelType = SystemConfiguration.Instance.VELDANIAConfiguration.ControlPanelType

            ' Try to locate the control panel back in to the same screen as it was before
            If Not (X = -1 And Y = -1) Then
                ' Attempt to locate the window to its last location, if we failed to do this then 
                ' use the windows default location

                ' Attempt to locate the control panel so that it overlaps the same screen that the
                ' control panel previously was visible on
                Dim rect As New Rectangle(New Point(X, Y), Me.m_ControlPanel.Size)
                If Session.IsVisibleOnAnyScreen(rect) Then
                    Me.m_ControlPanel.StartPosition = FormStartPosition.Manual
                    Me.m_ControlPanel.Location = New Point(X, Y)
                Else
                    Me.m_ControlPanel.StartPosition = FormStartPosition.WindowsDefaultLocation
                End If
            Else
                Me.m_ControlPanel.StartPosition = FormStartPosition.WindowsDefaultLocation
            End If
            Me.m_ControlPanel.TopMost = SystemConfiguration.Instance.VELDANIAConfiguration.KeepWindowOnTop
            Me.m_ControlPanel.Show()
            Me.m_ControlPanel.BringToFront()
        Else
            Me.m_ControlPanel.Show()
            Me.m_ControlPanel.BringToFront()
        End If
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Free managed resources when explicitly called
                If Me.m_RetryConnection IsNot Nothing Then
                    Me.m_RetryConnection.Dispose()
                End If
                If Me.m_AboutMenuItem IsNot Nothing Then
                    Me.m_AboutMenuItem.Dispose()
                End If
                If Me.m_ConfigurationMenuItem IsNot Nothing Then
                    Me.m_ConfigurationMenuItem.Dispose()
                End If
                If Me.m_ExitMenuItem IsNot Nothing Then
                    Me.m_ExitMenuItem.Dispose()
                End If
                If Me.m_ConnectMenuItem IsNot Nothing Then
                    Me.m_ConnectMenuItem.Dispose()
                End If
                If Me.m_DisconnectMenuItem IsNot Nothing Then
                    Me.m_DisconnectMenuItem.Dispose()
                End If
                If Me.m_KeepOnTopMenuItem IsNot Nothing Then
                    Me.m_KeepOnTopMenuItem.Dispose()
                End If
                If Me.m_ControlPanelTypeMenuItem IsNot Nothing Then
                    Me.m_ControlPanelTypeMenuItem.Dispose()
                End If
                If Me.m_ControlPanelTypeLargeMenuItem IsNot Nothing Then
                    Me.m_ControlPanelTypeLargeMenuItem.Dispose()
                End If
                If Me.m_ControlPanelTypeMiniMenuItem IsNot Nothing Then
                    Me.m_ControlPanelTypeMiniMenuItem.Dispose()
                End If
                If Me.m_ControlPanel IsNot Nothing Then
                    Me.m_ControlPanel.Dispose()
                End If
                If Me.m_ContextMenu IsNot Nothing Then
                    Me.m_ContextMenu.Dispose()
                End If
                If Me.m_TrayIcon IsNot Nothing Then
                    Me.m_TrayIcon.Dispose()
                End If
                If Me.SingleInstanceSemaphore IsNot Nothing Then
                    Me.SingleInstanceSemaphore.Close()
                End If
                If Me.m_AppContext IsNot Nothing Then
                    Me.m_AppContext.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
