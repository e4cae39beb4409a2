' Receives notifications from the state manager and re-raises them as ordinary .NET events, which
' the remotable wrapper handles and forwards. Each notification can arrive through a plain
' callback method or through a Begin/End pair. The Begin methods run the same RaiseEvent
' asynchronously through a delegate's BeginInvoke. The End methods then recover that delegate from
' the IAsyncResult and complete it. Handlers of these events may therefore run on a thread-pool
' thread rather than the caller's.
Imports System.ServiceModel

Namespace Remoting

''' <summary>
''' Multiple concurrency lets callbacks be dispatched at the same time, so handlers of the three
''' events can run concurrently on different threads.
''' </summary>
<CallbackBehavior(ConcurrencyMode:=ConcurrencyMode.Multiple)> _
Public Class StateManagerCallbacks
    Implements IStateManagerCallbacks

    Public Event StateChanged As EventHandler
    Public Event ForwardPowerLedChanged As EventHandler(Of PowerLedEventArgs)
    Public Event ReflectedPowerLedChanged As EventHandler(Of PowerLedEventArgs)

    Public Sub ForwardPowerLedChangedCallback(ByVal e As PowerLedEventArgs) Implements IStateManagerCallbacks.ForwardPowerLedChangedCallback
        RaiseEvent ForwardPowerLedChanged(Me, e)
    End Sub

    Public Sub ReflectedPowerLedChangedCallback(ByVal e As PowerLedEventArgs) Implements IStateManagerCallbacks.ReflectedPowerLedChangedCallback
        RaiseEvent ReflectedPowerLedChanged(Me, e)
    End Sub

    Public Sub StateChangedCallback() Implements IStateManagerCallbacks.StateChangedCallback
        RaiseEvent StateChanged(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' BeginInvoke raises the event on a pool thread and returns at once. Its result is a remoting
    ''' AsyncResult, which the End methods cast back to reach the delegate.
    ''' </summary>
    Public Function BeginOnStateChanged(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IStateManagerCallbacks.BeginOnStateChanged
        Dim StateChangedAction As New Action(Sub() RaiseEvent StateChanged(Me, New EventArgs))
        Return StateChangedAction.BeginInvoke(callback, asyncState)
    End Function

    Public Function BeginOnForwardPowerLedChanged(ByVal e As PowerLedEventArgs, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IStateManagerCallbacks.BeginOnForwardPowerLedChanged
        Dim ForwardAction As New Action(Of PowerLedEventArgs)(Sub(args) RaiseEvent ForwardPowerLedChanged(Me, args))
        Return ForwardAction.BeginInvoke(e, callback, asyncState)
    End Function

    Public Function BeginOnReflectedPowerLedChanged(ByVal e As PowerLedEventArgs, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IStateManagerCallbacks.BeginOnReflectedPowerLedChanged
        Dim ReflectedAction As New Action(Of PowerLedEventArgs)(Sub(args) RaiseEvent ReflectedPowerLedChanged(Me, args))
        Return ReflectedAction.BeginInvoke(e, callback, asyncState)
    End Function

    Public Sub EndOnForwardPowerLedChanged(ByVal result As System.IAsyncResult) Implements IStateManagerCallbacks.EndOnForwardPowerLedChanged
        ' This cast chain only works for a result returned by the matching Begin method. EndInvoke
        ' rethrows any exception an event handler raised.
        CType(CType(result, System.Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, Action(Of PowerLedEventArgs)).EndInvoke(result)
    End Sub

    Public Sub EndOnReflectedPowerLedChanged(ByVal result As System.IAsyncResult) Implements IStateManagerCallbacks.EndOnReflectedPowerLedChanged
        CType(CType(result, System.Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, Action(Of PowerLedEventArgs)).EndInvoke(result)
    End Sub

    Public Sub EndOnStateChanged(ByVal result As System.IAsyncResult) Implements IStateManagerCallbacks.EndOnStateChanged
        ' StateChanged is raised through a parameterless Action, so its result is cast to Action
        ' rather than Action(Of PowerLedEventArgs).
        CType(CType(result, System.Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, Action).EndInvoke(result)
    End Sub
End Class

End Namespace
