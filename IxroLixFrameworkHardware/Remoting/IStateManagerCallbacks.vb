Imports System
Imports System.ServiceModel

Namespace Remoting

''' <summary>
''' This is the client-side callback contract, named as CallbackContract by IStateManager; the
''' service calls these methods on the client.
''' </summary>
Public Interface IStateManagerCallbacks
#Region "Remoting Callback Methods"
  ''' <summary>
  ''' Indicates that the state machine state has changed.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub StateChangedCallback()

  ''' <summary>
  ''' Updates the foward power LED display state.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub ForwardPowerLedChangedCallback(ByVal e As PowerLedEventArgs)

  ''' <summary>
  ''' Updates the reflected power LED display state.
  ''' </summary>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub ReflectedPowerLedChangedCallback(ByVal e As PowerLedEventArgs)

  ''' <summary>
  '''Does the actual asynchronous callback to notify that the power state has been updated.
  ''' </summary>
  ''' <param name="e">The 
  ''' IxroLix.Framework.Hardware.PowerLedEventArgs that contains the updated value of the power LEDs.</param>
  ''' <param name="callback">The method to be called when the queued method call completes, can be Null.</param>
  ''' <param name="asyncState">Optional, additional state object from the caller.</param>
  ''' <returns>An IAsyncResult that you can track if more than on message has been queued.</returns>
  ''' <remarks></remarks>
  <OperationContract(AsyncPattern:=True)> Function BeginOnForwardPowerLedChanged( _
  ByVal e As PowerLedEventArgs, ByVal callback As AsyncCallback, ByVal asyncState As Object) As IAsyncResult

  ''' <summary>
  ''' Handles the end async callback mechanism.
  ''' </summary>
  ''' <param name="result">The IAsyncResult generated for this call.</param>
  ''' <remarks></remarks>
  Sub EndOnForwardPowerLedChanged(ByVal result As IAsyncResult)

  ''' <summary>
  '''Does the actual asynchronous callback to notify that the power state has been updated.
  ''' </summary>
  ''' <param name="e">The 
  ''' IxroLix.Framework.Hardware.PowerLedEventArgs that contains the updated value of the power LEDs.</param>
  ''' <param name="callback">The method to be called when the queued method call completes, can be Null.</param>
  ''' <param name="asyncState">Optional, additional state object from the caller.</param>
  ''' <returns>An IAsyncResult that you can track if more than on message has been queued.</returns>
  ''' <remarks></remarks>
  <OperationContract(AsyncPattern:=True)> Function BeginOnReflectedPowerLedChanged( _
     ByVal e As PowerLedEventArgs, ByVal callback As AsyncCallback, ByVal asyncState As Object) As IAsyncResult

  ''' <summary>
  ''' Handles the end async callback mechanism.
  ''' </summary>
  ''' <param name="result">The IAsyncResult generated for this call.</param>
  ''' <remarks></remarks>
  Sub EndOnReflectedPowerLedChanged(ByVal result As IAsyncResult)

  ''' <summary>
  '''Does the actual asynchronous callback to notify that the hardware state has been updated.
  ''' </summary>
  ''' <param name="callback">The method to be called when the queued method call completes, can be Null.</param>
  ''' <param name="asyncState">Optional, additional state object from the caller.</param>
  ''' <returns>An IAsyncResult that you can track if more than on message has been queued.</returns>
  ''' <remarks></remarks>
  <OperationContract(AsyncPattern:=True)> Function BeginOnStateChanged( _
  ByVal callback As AsyncCallback, ByVal asyncState As Object) As IAsyncResult

  ''' <summary>
  ''' Handles the end async callback mechanism.
  ''' </summary>
  ''' <param name="result">The IAsyncResult generated for this call.</param>
  ''' <remarks></remarks>
  Sub EndOnStateChanged(ByVal result As IAsyncResult)
#End Region

End Interface
End Namespace
