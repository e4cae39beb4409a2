Imports System.Threading
Imports System.Windows.Forms
Imports IxroLix.Configuration
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's Session on a UI thread of its own, as IxroLix.exe runs it, with its settings
''' in a folder of the tests' own; the tests act on it through that thread. Disposing it chooses
''' Exit from the tray menu and checks that Run returns.
''' </summary>
Public Class SessionFixture
    Implements IDisposable

    Private ReadOnly m_Ended As New ManualResetEventSlim
    Private m_Marshal As Control

    Public Sub New()
        UseTestSettingsFolder()
        With SystemConfiguration.Instance.VELDANIAConfiguration
            .VELDANIA2000COMPort = "COM250"
            .ControlPanelType = "Mini"
            .ShowControlPanelOnStartup = True
            .KeepWindowOnTop = True
            .MiniControlPanelLocationX = 40
            .MiniControlPanelLocationY = 50
            .LargeControlPanelLocationX = -1
            .LargeControlPanelLocationY = -1
            .RemoteConnectionPort = 18873
        End With
        Dim Ready As New ManualResetEventSlim
        UIThread.Post(Sub()
                          m_Marshal = New Control
                          m_Marshal.CreateControl()
                          Ready.Set()
                          Session.GetSession.Run()
                      End Sub, m_Ended)
        Ready.Wait()
        WaitFor(Function() HardwareTests.Member(Session.GetSession, "m_AppContext") IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Points ApplicationData, where SystemConfiguration keeps IxroLix.Config.xml, at a new folder.
    ''' </summary>
    Friend Shared Sub UseTestSettingsFolder()
        Static Folder As String = Nothing
        If Folder Is Nothing Then
            Folder = IO.Path.Combine(IO.Path.GetTempPath, "IxroLixTests" & Guid.NewGuid.ToString("N"))
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        End If
    End Sub

    Friend Shared ReadOnly Property Settings() As VELDANIAConfiguration
        Get
            Return SystemConfiguration.Instance.VELDANIAConfiguration
        End Get
    End Property

    Friend ReadOnly Property Session() As Session
        Get
            Return Session.GetSession
        End Get
    End Property

    Friend Function [Get](ByVal Name As String) As Object
        Return OnUI(Function() HardwareTests.Member(Session, Name))
    End Function

    ''' <summary>
    ''' The tray menu's item of that field name in Session.
    ''' </summary>
    Friend Function TrayItem(ByVal Name As String) As MenuItem
        Return DirectCast(HardwareTests.Member(Session, Name), MenuItem)
    End Function

    Friend Function OnUI(Of T)(ByVal Work As Func(Of T)) As T
        Return DirectCast(m_Marshal.Invoke(Work), T)
    End Function

    Friend Sub OnUI(ByVal Work As Action)
        m_Marshal.Invoke(Work)
    End Sub

    ''' <summary>
    ''' For work that opens a modal window: returns at once.
    ''' </summary>
    Friend Sub BeginOnUI(ByVal Work As Action)
        m_Marshal.BeginInvoke(Work)
    End Sub

    Friend Shared Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 10)
        Dim Until As DateTime = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Until Then Throw New TimeoutException("The condition was not met in " & Seconds & " s")
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Waits for an open window of type T (and caption, if given) and gives it.
    ''' </summary>
    Friend Function WaitForForm(Of T As Form)(Optional ByVal Caption As String = Nothing) As T
        Dim Found As T = Nothing
        WaitFor(Function()
                    Found = OnUI(Function() Application.OpenForms.OfType(Of T).FirstOrDefault(Function(Open) Caption Is Nothing OrElse Open.Text = Caption))
                    Return Found IsNot Nothing
                End Function)
        Return Found
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        OnUI(Sub() TrayItem("m_ExitMenuItem").PerformClick())
        If Not m_Ended.Wait(10000) Then Throw New TimeoutException("Exit did not end the session")
    End Sub
End Class
