Imports System.ServiceModel

Namespace Remoting

<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId:="Remotable")> _
Public Class StateManagerRemotableWrapper

    'Definitions
    '***********
    Private m_Proxy As IStateManager
    Private WithEvents m_Callbacks As StateManagerCallbacks
    Private m_RemoteMode As Boolean = False
    Private m_Faulted As Boolean = False
    Private WithEvents m_ChannelFactory As DuplexChannelFactory(Of IStateManager)

    'Events
    '******
    Public Event ChannelFault As EventHandler
    Public Event StateChanged As EventHandler
    Public Event ForwardPowerLedChanged As EventHandler(Of PowerLedEventArgs)
    Public Event ReflectedPowerLedChanged As EventHandler(Of PowerLedEventArgs)

    'Constructors
    '************
    Private Sub New()
    End Sub

    'NOTE: This constructor is for a local object, either implemented within RF Director or by the server.
    'Remote connections need a different constructor.
    Public Shared Function CreateStateManagerWrapper(ByVal ComPort As String, _
                                             ByVal SupportsPowerOn As Boolean, _
                                             ByVal DeterminingOperateMode As Boolean, _
                                             ByVal RemotePowerOnMechanism As RemotePowerOnSystem) As StateManagerRemotableWrapper

        ' The private constructor forces use of the two factory methods. In local mode
        ' m_RemoteMode stays False, so CloseRemoteConnection does nothing and m_ChannelFactory
        ' stays Nothing.
        Dim TempWrapper As New StateManagerRemotableWrapper
        Dim LocalStateManagerProxy As New StateManagerProxy(ComPort, SupportsPowerOn, DeterminingOperateMode, RemotePowerOnMechanism)
        'Get callback object wired up
        Dim CallbackObject As New StateManagerCallbacks
        ' Registering the callback object with the proxy routes StateManager events through the
        ' same StateManagerCallbacks path used by remote clients.
        LocalStateManagerProxy.SubscribeEventsLocal(CallbackObject)
        'and return it. No need to check anything - since this is all on our local machine we'll assume that
        'it succeeds
        TempWrapper.m_Proxy = LocalStateManagerProxy
        ' Assigning the WithEvents field is what attaches the m_Callbacks handlers that re-raise
        ' the events from this wrapper.
        TempWrapper.m_Callbacks = CallbackObject
        Return TempWrapper

    End Function

    Public Shared Function ConnectStateManagerWrapper(ByVal binding As Channels.Binding, _
                                                ByVal Endpoint As EndpointAddress) As StateManagerRemotableWrapper
        'Set up the object first
        Dim TempWrapper As New StateManagerRemotableWrapper
        TempWrapper.m_RemoteMode = True
        'Get callback object wired up
        Dim CallbackObject As New StateManagerCallbacks
        ' The callback object must exist before the factory is built, since the duplex factory
        ' takes it as the instance that receives server notifications.
        TempWrapper.m_Callbacks = CallbackObject
        'Create the channel factory for the channel we want
        TempWrapper.m_ChannelFactory = New DuplexChannelFactory(Of IStateManager)(TempWrapper.m_Callbacks, binding, Endpoint)
        'Open the ChannelFactory in prep
        TempWrapper.m_ChannelFactory.Open()
        'Grab a channel to work on from that factory
        Dim TempProxy As IStateManager
        Try
            TempProxy = TempWrapper.m_ChannelFactory.CreateChannel
        Catch exRefused As System.Net.Sockets.SocketException
            ' Under Mono CreateChannel already connects, so a server that cannot be reached shows here.
            TempWrapper.m_ChannelFactory.Abort()
            Return Nothing
        End Try
        'Wire up the Faulted handler for the factory and channel
        AddHandler CType(TempProxy, ICommunicationObject).Faulted, AddressOf TempWrapper.ChannelFaultedHandler
        ' The Faulted handler is attached before the first call, so a fault during SubscribeEvents
        ' is still recorded and raised as ChannelFault.
        TempWrapper.m_Faulted = False
        'Open the channel
        TempWrapper.m_Proxy = TempProxy
        Try
            ' SubscribeEvents is the first real call to the server, so an unreachable or silent
            ' endpoint shows up here.
            TempWrapper.m_Proxy.SubscribeEvents()
        Catch exNoServer As EndpointNotFoundException
            ' Nothing means the server could not be reached or did not answer in time, and callers
            ' must check for it. Other exceptions propagate to the caller. Aborting the factory
            ' also aborts the channel it made.
            TempWrapper.m_ChannelFactory.Abort()
            Return Nothing
        Catch exTimeout As TimeoutException
            TempWrapper.m_ChannelFactory.Abort()
            Return Nothing
        End Try
        Return TempWrapper

    End Function

    ''' <summary>
    ''' m_Faulted also stops CloseRemoteConnection from unsubscribing and closing the channel and
    ''' factory.
    ''' </summary>
    Private Sub ChannelFaultedHandler(ByVal sender As Object, ByVal e As EventArgs)
        'Remember that the channel has faulted
        m_Faulted = True
        RaiseEvent ChannelFault(Me, New EventArgs)
    End Sub

    Public Sub CloseRemoteConnection()
        'Disconnect from the remote object
        If Me.m_RemoteMode Then
            'Remove the Faulted handler for the factory and channel
            RemoveHandler CType(Me.m_Proxy, ICommunicationObject).Faulted, AddressOf ChannelFaultedHandler
            ' Close on a faulted channel throws, so unsubscribing and closing happen only on an
            ' open, unfaulted channel; any other is aborted. The Faulted handler is removed first
            ' so that closing does not raise ChannelFault.
            If CType(Me.m_Proxy, ICommunicationObject).State = CommunicationState.Opened And Not m_Faulted Then
                'Unsubscribe our events
                m_Proxy.UnsubscribeEvents()
                'Close our binding
                CType(Me.m_Proxy, ICommunicationObject).Close()
            Else
                CType(Me.m_Proxy, ICommunicationObject).Abort()
            End If
            'Free our binding reference
            Me.m_Proxy = Nothing
            'Close off the ChannelFactory (must do this by hand since we're
            'calling CreateChannel ourselves and managing the factory
            If Me.m_ChannelFactory.State = CommunicationState.Opened And Not m_Faulted Then
                ' The same rule applies as for the channel: a faulted factory is aborted, not closed.
                Me.m_ChannelFactory.Close()
            Else
                Me.m_ChannelFactory.Abort()
            End If
            'Free our factory reference
            Me.m_ChannelFactory = Nothing
        End If
    End Sub

    'Properties
    '**********
    Public ReadOnly Property Proxy() As IStateManager
        Get
            ' After CloseRemoteConnection this is Nothing, and every property and wrapper method
            ' below dereferences it. None of them may be called after closing.
            Return m_Proxy
        End Get
    End Property
    Public ReadOnly Property State() As AmplifierState
        Get
            ' In remote mode each property read is a server round trip and may throw a
            ' communication exception.
            Return m_Proxy.GetState
        End Get
    End Property
    Public ReadOnly Property UIState() As UIState
        Get
            Return m_Proxy.GetUIState
        End Get
    End Property
    Public ReadOnly Property COMPortOpen() As Boolean
        Get
            Return m_Proxy.GetCOMPortOpen
        End Get
    End Property
    Public ReadOnly Property SupportsRemotePowerOn() As Boolean
        Get
            Return m_Proxy.GetSupportsRemotePowerOn
        End Get
    End Property
    Public Property COMPort() As String
        Get
            Return m_Proxy.GetCOMPort
        End Get
        Set(ByVal value As String)
            m_Proxy.SetCOMPort(value)
        End Set
    End Property

    'Event-Related Functions
    '***********************
    Private Sub m_Callbacks_ForwardPowerLedChanged(ByVal sender As Object, ByVal e As PowerLedEventArgs) Handles m_Callbacks.ForwardPowerLedChanged
        ' The event is re-raised with the original sender, which is the StateManagerCallbacks
        ' object, not this wrapper.
        RaiseEvent ForwardPowerLedChanged(sender, e)
    End Sub

    Private Sub m_Callbacks_ReflectedPowerLedChanged(ByVal sender As Object, ByVal e As PowerLedEventArgs) Handles m_Callbacks.ReflectedPowerLedChanged
        RaiseEvent ReflectedPowerLedChanged(sender, e)
    End Sub

    Private Sub m_Callbacks_StateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Callbacks.StateChanged
        RaiseEvent StateChanged(sender, e)
    End Sub

    'Wrapper Methods
    '***************

    'Simple ones first!
    Public Sub Connect()
        m_Proxy.Connect()
    End Sub
    Public Sub Disconnect()
        m_Proxy.Disconnect()
    End Sub
    Public Sub OnOff()
        m_Proxy.OnOff()
    End Sub
    Public Sub OperateStandby()
        m_Proxy.OperateStandby()
    End Sub
    Public Sub SelectAntenna0()
        m_Proxy.SelectAntenna0()
    End Sub
    Public Sub SelectAntenna1()
        m_Proxy.SelectAntenna1()
    End Sub
    Public Sub SelectAntenna2()
        m_Proxy.SelectAntenna2()
    End Sub
    Public Sub SelectAntenna3()
        m_Proxy.SelectAntenna3()
    End Sub
    Public Sub SelectAntenna4()
        m_Proxy.SelectAntenna4()
    End Sub
    Public Sub SelectAntenna5()
        m_Proxy.SelectAntenna5()
    End Sub
    Public Sub SelectAntenna6()
        m_Proxy.SelectAntenna6()
    End Sub
    Public Sub SelectAntenna7()
        m_Proxy.SelectAntenna7()
    End Sub
    Public Sub SelectAntenna8()
        m_Proxy.SelectAntenna8()
    End Sub
    Public Sub SelectAntenna9()
        m_Proxy.SelectAntenna9()
    End Sub
    Public Sub SetMetricA(ByVal Metric As MeasurementMetricType)
        m_Proxy.SetMetricA(Metric)
    End Sub
    Public Sub SetMetricB(ByVal Metric As MeasurementMetricType)
        m_Proxy.SetMetricB(Metric)
    End Sub
    Public Sub StartMeasuring(ByVal MetricA As MeasurementMetricType, ByVal MetricB As MeasurementMetricType)
        m_Proxy.StartMeasuring(MetricA, MetricB)
    End Sub
    Public Sub StopMeasuring()
        m_Proxy.StopMeasuring()
    End Sub
    Public Sub SetFrequencyBand(ByVal FrequencyHertz As Integer)
        m_Proxy.SetFrequencyBand(FrequencyHertz)
    End Sub

End Class

End Namespace
