Imports System.ServiceModel

Namespace Remoting

''' <summary>
''' Single instance mode means every client shares this one object and its subscriber list. Multiple
''' concurrency lets their calls run at the same time.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)> _
Friend Class StateManagerProxy
    Implements IStateManager

    'Definitions
    '***********
    Dim m_EventSubscribers As New List(Of IStateManagerCallbacks) 'List of clients that have requested events from us
    ''' <summary>
    ''' Assigning this WithEvents field in the constructor attaches the Handles methods below, so
    ''' StateManager events reach subscribers from construction on.
    ''' </summary>
    Private WithEvents m_StateManager As StateManager  'StateManager object that we encapsulate


    'Constructor
    '***********
    Friend Sub New(ByVal ComPort As String, _
                   ByVal SupportsPowerOn As Boolean, _
                   ByVal DeterminingOperateMode As Boolean, _
                   ByVal RemotePowerOnMechanism As RemotePowerOnSystem)
        'Create StateManager object
        m_StateManager = New StateManager(ComPort, SupportsPowerOn, DeterminingOperateMode, RemotePowerOnMechanism)
    End Sub

    'Methods
    '********
    '''''General Services
    Friend Sub SubscribeEventsLocal(ByVal Callback As IStateManagerCallbacks)
        'This is a local callback, from within the StateManagerRemotableWrapper itself, for a locally
        'run StateManagerProxy.
        SyncLock m_EventSubscribers
            m_EventSubscribers.Add(Callback)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each member forwards straight to the StateManager. Calls from different clients may arrive
    ''' concurrently.
    ''' </summary>
    Public Sub Connect() Implements IStateManager.Connect
        m_StateManager.Connect()
    End Sub
    Public Sub Disconnect() Implements IStateManager.Disconnect
        m_StateManager.Disconnect()
    End Sub
    Public Sub OnOff() Implements IStateManager.OnOff
        m_StateManager.OnOff()
    End Sub
    Public Sub OperateStandby() Implements IStateManager.OperateStandby
        m_StateManager.OperateStandby()
    End Sub
    Public Sub SelectAntenna0() Implements IStateManager.SelectAntenna0
        m_StateManager.SelectAntenna0()
    End Sub
    Public Sub SelectAntenna1() Implements IStateManager.SelectAntenna1
        m_StateManager.SelectAntenna1()
    End Sub
    Public Sub SelectAntenna2() Implements IStateManager.SelectAntenna2
        m_StateManager.SelectAntenna2()
    End Sub
    Public Sub SelectAntenna3() Implements IStateManager.SelectAntenna3
        m_StateManager.SelectAntenna3()
    End Sub
    Public Sub SelectAntenna4() Implements IStateManager.SelectAntenna4
        m_StateManager.SelectAntenna4()
    End Sub
    Public Sub SelectAntenna5() Implements IStateManager.SelectAntenna5
        m_StateManager.SelectAntenna5()
    End Sub
    Public Sub SelectAntenna6() Implements IStateManager.SelectAntenna6
        m_StateManager.SelectAntenna6()
    End Sub
    Public Sub SelectAntenna7() Implements IStateManager.SelectAntenna7
        m_StateManager.SelectAntenna7()
    End Sub
    Public Sub SelectAntenna8() Implements IStateManager.SelectAntenna8
        m_StateManager.SelectAntenna8()
    End Sub
    Public Sub SelectAntenna9() Implements IStateManager.SelectAntenna9
        m_StateManager.SelectAntenna9()
    End Sub
    Public Sub SetMetricA(ByVal Metric As MeasurementMetricType) Implements IStateManager.SetMetricA
        m_StateManager.SetMetricA(Metric)
    End Sub
    Public Sub SetMetricB(ByVal Metric As MeasurementMetricType) Implements IStateManager.SetMetricB
        m_StateManager.SetMetricB(Metric)
    End Sub
    Public Sub StartMeasuring(ByVal MetricA As MeasurementMetricType, ByVal MetricB As MeasurementMetricType) Implements IStateManager.StartMeasuring
        m_StateManager.StartMeasuring(MetricA, MetricB)
    End Sub
    Public Sub StopMeasuring() Implements IStateManager.StopMeasuring
        m_StateManager.StopMeasuring()
    End Sub
    Public Sub SetFrequencyBand(ByVal FrequencyHertz As Integer) Implements IStateManager.SetFrequencyBand
        m_StateManager.SetFrequencyBand(FrequencyHertz)
    End Sub

    '''''Property Getters and Setters
    Public Function GetState() As AmplifierState Implements IStateManager.GetState
        ' The getters read the StateManager properties on every call, and nothing is cached here.
        Return m_StateManager.State
    End Function
    Public Function GetUIState() As UIState Implements IStateManager.GetUIState
        Return m_StateManager.UIState
    End Function
    Public Function GetCOMPort() As String Implements IStateManager.GetCOMPort
        Return m_StateManager.COMPort
    End Function
    Public Function GetCOMPortOpen() As Boolean Implements IStateManager.GetCOMPortOpen
        Return m_StateManager.COMPortOpen
    End Function
    Public Function GetSupportsRemotePowerOn() As Boolean Implements IStateManager.GetSupportsRemotePowerOn
        Return m_StateManager.SupportsRemotePowerOn
    End Function
    Public Sub SetCOMPort(ByVal value As String) Implements IStateManager.SetCOMPort
        m_StateManager.COMPort = value
    End Sub

    '''''Event Notification Subscription
    Public Sub SubscribeEvents() Implements IStateManager.SubscribeEvents
        'Get the calling OperationContext (the thing that calls this event)
        Dim CallbackHandler As IStateManagerCallbacks = OperationContext.Current.GetCallbackChannel(Of IStateManagerCallbacks)()
        'Add it to the list of subscribers
        SyncLock m_EventSubscribers
            If Not m_EventSubscribers.Contains(CallbackHandler) Then
                ' The Contains check keeps a client that subscribes twice from receiving each
                ' notification twice.
                m_EventSubscribers.Add(CallbackHandler)
            End If
        End SyncLock
    End Sub

    Public Sub UnsubscribeEvents() Implements IStateManager.UnsubscribeEvents
        'Get the calling OperationContext (the thing that calls this event)
        Dim CallbackHandler As IStateManagerCallbacks = OperationContext.Current.GetCallbackChannel(Of IStateManagerCallbacks)()
        'Remove it from the list of subscribers if present
        SyncLock m_EventSubscribers
            If m_EventSubscribers.Contains(CallbackHandler) Then
                ' Unsubscribing a client that never subscribed leaves the list unchanged.
                m_EventSubscribers.Remove(CallbackHandler)
            End If
        End SyncLock

    End Sub

    Private Sub m_StateManager_ForwardPowerLedChanged(ByVal sender As Object, ByVal e As PowerLedEventArgs) Handles m_StateManager.ForwardPowerLedChanged
        'Maintain a list of home-brewed async exceptions (or disconnected clients)
        Dim BadClients As New List(Of IStateManagerCallbacks)

        ' With no subscribers nothing is sent and no list is walked.
        SyncLock m_EventSubscribers
            If m_EventSubscribers.Count = 0 Then
                Exit Sub
            Else
                ' Begin returns without waiting for the client, so one slow subscriber does not delay
                ' the rest. A CommunicationException thrown synchronously by Begin marks a client as
                ' bad here; one that surfaces later in the End callback is handled by EndNotification.
                For Each Subscriber As IStateManagerCallbacks In m_EventSubscribers
                    Try
                        Subscriber.BeginOnForwardPowerLedChanged(e, Sub(ar) EndNotification(Subscriber, Sub() Subscriber.EndOnForwardPowerLedChanged(ar)), Nothing)
                    Catch ex As CommunicationException
                        BadClients.Add(Subscriber)
                    End Try
                Next

                ' Removal is deferred until after the loop because removing from a List inside For
                ' Each over that list throws InvalidOperationException.
                If BadClients.Count > 0 Then
                    For Each BadClient As IStateManagerCallbacks In BadClients
                        m_EventSubscribers.Remove(BadClient)
                    Next
                End If
            End If
        End SyncLock
    End Sub

    Private Sub m_StateManager_ReflectedPowerLedChanged(ByVal sender As Object, ByVal e As PowerLedEventArgs) Handles m_StateManager.ReflectedPowerLedChanged
        'Maintain a list of home-brewed async exceptions (or disconnected clients)
        Dim BadClients As New List(Of IStateManagerCallbacks)

        SyncLock m_EventSubscribers
            If m_EventSubscribers.Count = 0 Then
                Exit Sub
            Else
                ' This follows the same delivery and pruning rules as the forward power handler.
                For Each Subscriber As IStateManagerCallbacks In m_EventSubscribers
                    Try
                        Subscriber.BeginOnReflectedPowerLedChanged(e, Sub(ar) EndNotification(Subscriber, Sub() Subscriber.EndOnReflectedPowerLedChanged(ar)), Nothing)
                    Catch ex As CommunicationException
                        BadClients.Add(Subscriber)
                    End Try
                Next

                If BadClients.Count > 0 Then
                    For Each BadClient As IStateManagerCallbacks In BadClients
                        m_EventSubscribers.Remove(BadClient)
                    Next
                End If
            End If
        End SyncLock
    End Sub

    Private Sub m_StateManager_StateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_StateManager.StateChanged
        'Maintain a list of home-brewed async exceptions (or disconnected clients)
        Dim BadClients As New List(Of IStateManagerCallbacks)

        SyncLock m_EventSubscribers
            If m_EventSubscribers.Count = 0 Then
                Exit Sub
            Else
                ' This follows the same delivery and pruning rules as the forward power handler.
                For Each Subscriber As IStateManagerCallbacks In m_EventSubscribers
                    Try
                        Subscriber.BeginOnStateChanged(Sub(ar) EndNotification(Subscriber, Sub() Subscriber.EndOnStateChanged(ar)), Nothing)
                    Catch ex As CommunicationException
                        BadClients.Add(Subscriber)
                    End Try
                Next

                If BadClients.Count > 0 Then
                    For Each BadClient As IStateManagerCallbacks In BadClients
                        m_EventSubscribers.Remove(BadClient)
                    Next
                End If
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Ends one notification on the thread that completed it. A client that went away or timed out
    ''' while the notification was in flight is dropped, as Begin's failures are, instead of the
    ''' exception ending the service's process.
    ''' </summary>
    Private Sub EndNotification(ByVal Subscriber As IStateManagerCallbacks, ByVal EndCall As Action)
        Try
            EndCall()
        Catch ex As Exception When TypeOf ex Is CommunicationException OrElse TypeOf ex Is TimeoutException
            SyncLock m_EventSubscribers
                m_EventSubscribers.Remove(Subscriber)
            End SyncLock
        End Try
    End Sub

End Class

End Namespace
