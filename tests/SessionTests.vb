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

    Private ReadOnly m_Program As SessionFixture

    Public Sub New(ByVal Program As SessionFixture)
        m_Program = Program
    End Sub

    Private Sub Click(ByVal MenuItemName As String)
        m_Program.OnUI(Sub() DirectCast(HardwareTests.Member(m_Program.Session, MenuItemName), MenuItem).PerformClick())
    End Sub

    Private Function Panel() As ControlPanelMini
        Return DirectCast(m_Program.Get("m_ControlPanel"), ControlPanelMini)
    End Function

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
        Dim FileName As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VELVARA Systems\VELDANIA Director\IxroLix.Config.xml"
        Return New XmlConfigSource(FileName).Configs("VELDANIAConfiguration")
    End Function

    ''' <summary>
    ''' Connects the session's state manager, then gives its connection the amplifier's replies.
    ''' </summary>
    Private Function ConnectAmplifier() As VELDANIA2000Connection
        Dim Manager As Object = HardwareTests.Member(HardwareTests.Member(m_Program.Session.StateManager, "m_Proxy"), "m_StateManager")
        Dim Connection As VELDANIA2000Connection = DirectCast(HardwareTests.Member(Manager, "m_Connection"), VELDANIA2000Connection)
        m_Program.OnUI(Sub() Panel.ConnectToolStripMenuItem.PerformClick())
        Receive(Connection, "L")
        Receive(Connection, "W1:0312")
        Return Connection
    End Function

    Private Shared Sub Receive(ByVal Connection As VELDANIA2000Connection, ByVal Command As String)
        Connection.DecodeMessages(New Byte() {&H71, &H41}.Concat(Command.Select(Function(c) CByte(AscW(c)))).Concat(New Byte() {&HD}).ToArray)
    End Sub

    <Fact>
    Public Sub StartShowsTheTrayMenuAndTheControlPanelAtItsPlace()
        Dim Tray As NotifyIcon = DirectCast(m_Program.Get("m_TrayIcon"), NotifyIcon)
        Assert.True(m_Program.OnUI(Function() Tray.Visible AndAlso Tray.Icon IsNot Nothing AndAlso Tray.Text = "VELDANIA Director"))
        Assert.Equal({"&Configuration...", "Control Panel Type", "Keep on top", "-", "Connect", "Disconnect", "-", "&About...", "-", "E&xit"},
                     m_Program.OnUI(Function() Tray.ContextMenu.MenuItems.Cast(Of MenuItem).Select(Function(Item) Item.Text).ToArray))
        Assert.Equal({"Large", "Mini"}, m_Program.OnUI(Function() DirectCast(m_Program.Get("m_ControlPanelTypeMenuItem"), MenuItem).MenuItems.Cast(Of MenuItem).Select(Function(Item) Item.Text).ToArray))
        Assert.Empty(m_Program.OnUI(Function() Application.OpenForms.OfType(Of SplashScreen).ToList))

        Assert.IsType(Of ControlPanelMini)(Panel)
        Assert.True(m_Program.OnUI(Function() Panel.Visible))
        Assert.Equal(New Point(40, 50), m_Program.OnUI(Function() Panel.Location))
        Assert.True(ShowsOnDisplay("    DISCONNECTED    "))
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersionAndClosesWithOK()
        m_Program.BeginOnUI(Sub() DirectCast(HardwareTests.Member(m_Program.Session, "m_AboutMenuItem"), MenuItem).PerformClick())
        Dim About As AboutDialog = m_Program.WaitForForm(Of AboutDialog)()
        Dim Text As String = m_Program.OnUI(Function() String.Join(" ", About.Controls.Cast(Of Control).Select(Function(Item) Item.Text)))
        Assert.Contains("VELDANIA Director", Text)
        Assert.Contains("Version " & GetType(Session).Assembly.GetName.Version.ToString, Text)
        m_Program.OnUI(Sub() DirectCast(About.AcceptButton, Button).PerformClick())
        SessionFixture.WaitFor(Function() m_Program.OnUI(Function() Not Application.OpenForms.OfType(Of AboutDialog).Any))
    End Sub

End Class
