Imports System.Reflection
Imports System.Threading
Imports IxroLix.Framework.Hardware
Imports IxroLix.Framework.Hardware.Remoting
Imports Xunit

Public Class HardwareTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so every test gets its own wrapper
    ''' and connection.
    ''' </summary>
    Private ReadOnly m_Wrapper As StateManagerRemotableWrapper
    Private ReadOnly m_Connection As VELDANIA2000Connection

    Public Sub New()
        ' Built the way Session builds its local state manager.
        m_Wrapper = StateManagerRemotableWrapper.CreateStateManagerWrapper("COM250", True, False, RemotePowerOnSystem.RTS)
        ' The connection is reached through two private members: the wrapper's proxy, then that
        ' proxy's state manager.
        Dim Manager As Object = Member(m_Wrapper, "m_Proxy")
        Manager = Member(Manager, "m_StateManager")
        m_Connection = DirectCast(Member(Manager, "m_Connection"), VELDANIA2000Connection)
    End Sub

    ''' <summary>
    ''' A non-public instance property is tried first, then a field. A name that is neither makes
    ''' GetField give Nothing and the call throw NullReferenceException. Private members declared on
    ''' a base type are not found.
    ''' </summary>
    Friend Shared Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim Prop As PropertyInfo = Target.GetType.GetProperty(Name, Flags)
        If Prop IsNot Nothing Then Return Prop.GetValue(Target, Nothing)
        Return Target.GetType.GetField(Name, Flags).GetValue(Target)
    End Function

    ''' <summary>Sends one frame from the amplifier (0x41) to this connection (0x71).</summary>
    Private Sub Receive(ByVal Command As String)
        ' The frame is the two address bytes, then each command character as one byte, then &HD.
        ' CByte throws OverflowException for a character above code 255.
        Dim Frame As New List(Of Byte) From {&H71, &H41}
        For Each c As Char In Command
            Frame.Add(CByte(AscW(c)))
        Next
        Frame.Add(&HD)
        ' Bytes are fed straight to DecodeMessages, so no serial port is opened.
        m_Connection.DecodeMessages(Frame.ToArray)
    End Sub

    Private Sub Detect()
        ' This is the frame after which the connection reports the amplifier detected. Most tests
        ' send it before any other frame.
        m_Connection.DecodeMessages(New Byte() {&H71, &H41, &H4C, &HD})
    End Sub

    <Fact>
    Public Sub StatusFrameSetsLampsByName()
        Detect()
        ' With 8 and 4 the Operate, Protection and Heater lamps are on and Standby and Plate are
        ' off. Then 2 and 1 turn Standby and Plate on and Operate and Protection off. State is
        ' read once and checked again, so it must reflect later frames.
        Receive("U" & ChrW(8) & ChrW(4))
        Dim State As AmplifierState = m_Wrapper.State
        Assert.Equal(LedStatus.On, State.OperateLED)
        Assert.Equal(LedStatus.Off, State.StandbyLED)
        Assert.Equal(LedStatus.On, State.ProtectionLED)
        Assert.Equal(LedStatus.On, State.HeaterLED)
        Assert.Equal(LedStatus.Off, State.PlateLED)
        Receive("U" & ChrW(2) & ChrW(1))
        Assert.Equal(LedStatus.Off, State.OperateLED)
        Assert.Equal(LedStatus.On, State.StandbyLED)
        Assert.Equal(LedStatus.Off, State.ProtectionLED)
        Assert.Equal(LedStatus.On, State.PlateLED)
    End Sub

    <Fact>
    Public Sub DetectionThenSegmentReplyShowsTheSegment()
        Detect()
        Assert.Equal(PowerState.Connected, m_Wrapper.State.PowerState)
        Assert.True(m_Connection.VELDANIA2000Detected)
        ' The address is the sender byte of the detection frame.
        Assert.Equal(&H41, m_Connection.VELDANIANetworkVELDANIA2000AAddress)
        Receive("W1:0312")
        Dim State As AmplifierState = m_Wrapper.State
        Assert.EndsWith(" STBY", State.DisplayLine1)
        Assert.Equal("13.700-13.800 A3 USR", State.DisplayLine2)
        Assert.Equal(FrequencyBand.Band80m, State.Band)
        Assert.True(m_Wrapper.UIState.OperateStandbyEnabled)
    End Sub

    <Fact>
    Public Sub SplitFrameIsDecodedOnceAndPowerLedBytesGiveLevels()
        Dim Operate As Integer = 0
        AddHandler m_Connection.OperateModeOn, Sub(s, e) Operate += 1
        ' A header alone raises nothing. After the rest of the frame and an empty call,
        ' OperateModeOn must have fired exactly once.
        m_Connection.DecodeMessages(New Byte() {&H71, &H41})
        Assert.Equal(0, Operate)
        m_Connection.DecodeMessages(New Byte() {AscW("O"c), &H0})
        m_Connection.DecodeMessages(New Byte() {})
        Assert.Equal(1, Operate)
        ' A frame that ends after the first letter of a two-letter type is reported as unknown.
        Dim Unknown As String = Nothing
        AddHandler m_Connection.UnknownMessage, Sub(s, e) Unknown = e.Message
        m_Connection.DecodeMessages(New Byte() {&H71, &H41, AscW("W"c), &HD})
        ' The unknown-message text gives the sender and receiver in hex, the command letter and
        ' empty data.
        Assert.Equal("From: 41 To: 71 Command: W Data: ", Unknown)

        Dim Forward As Integer = -1, Reflected As Integer = -1
        ' The two power LED events are awaited with a 5 s limit rather than read at once after the
        ' call.
        Using Both As New CountdownEvent(2)
            AddHandler m_Wrapper.ForwardPowerLedChanged, Sub(s, e)
                                                             Forward = e.Level
                                                             Both.Signal()
                                                         End Sub
            AddHandler m_Wrapper.ReflectedPowerLedChanged, Sub(s, e)
                                                               Reflected = e.Level
                                                               Both.Signal()
                                                           End Sub
            ' These two bytes are sent with no address header or closing byte.
            m_Connection.DecodeMessages(New Byte() {&H85, &HA3})
            Assert.True(Both.Wait(5000))
        End Using
        Assert.Equal(5, Forward)
        Assert.Equal(3, Reflected)
    End Sub

    <Fact>
    Public Sub MeasurementOfMetricAIsShownOnLineFour()
        Detect()
        ' Bias is measured as metric A and HV as metric B; the "b" reply fills metric A.
        m_Wrapper.StartMeasuring(MeasurementMetricType.Bias, MeasurementMetricType.HV)
        Receive("b45")
        Dim State As AmplifierState = m_Wrapper.State
        Assert.Equal("-34V", State.MetricAValue)
        Assert.Equal(" BIAS      HV       ", State.DisplayLine3)
        Assert.Equal(" -34V              ", State.DisplayLine4.Substring(0, 19))
        Receive("I3")
        ' £ and ¬ are among the characters the display tests require the LED font to draw.
        Assert.Equal("£C¬¬¬__________ STBY", State.DisplayLine1)
    End Sub

    <Fact>
    Public Sub ErrorIsCentredUntilOperateStandby()
        Detect()
        Receive("E0500")
        Receive("I0")
        Dim State As AmplifierState = m_Wrapper.State
        Assert.Equal(PowerState.ErrorState, State.PowerState)
        ' Error text is centred in 20 characters: 4 + 12 + 4 for LINE VOLTAGE and 6 + 8 + 6 for
        ' TOO HIGH.
        Assert.Equal("    LINE VOLTAGE    ", State.DisplayLine1)
        Assert.Equal("      TOO HIGH      ", State.DisplayLine2)
        ' OperateStandby clears the error state back to Connected.
        m_Wrapper.OperateStandby()
        Assert.Equal(PowerState.Connected, m_Wrapper.State.PowerState)
    End Sub

    <Theory>
    <InlineData(True, "    POWER IS OFF    ")>
    <InlineData(False, "    DISCONNECTED    ")>
    Public Sub ConnectionTimeoutShowsPowerOffOnlyWithRemotePowerOn(ByVal RemotePowerOn As Boolean, ByVal Expected As String)
        ' Each data row builds its own wrapper, because RemotePowerOn is fixed when the wrapper is
        ' created.
        Dim Wrapper As StateManagerRemotableWrapper = StateManagerRemotableWrapper.CreateStateManagerWrapper("COM250", RemotePowerOn, False, RemotePowerOnSystem.RTS)
        Dim Manager As Object = Member(Member(Wrapper, "m_Proxy"), "m_StateManager")
        Dim Connection As VELDANIA2000Connection = DirectCast(Member(Manager, "m_Connection"), VELDANIA2000Connection)
        ' A Timeout of 1 makes ConnectionTimeout fire well within the 5 s wait.
        Connection.Timeout = 1
        Using TimedOut As New ManualResetEventSlim
            AddHandler Connection.ConnectionTimeout, Sub(s, e) TimedOut.Set()
            Wrapper.Connect()
            Assert.Equal("    DISCONNECTED    ", Wrapper.State.DisplayLine1)
            Assert.True(TimedOut.Wait(5000))
        End Using
        Thread.Sleep(200)
        Assert.Equal(Expected, Wrapper.State.DisplayLine1)
    End Sub

End Class
