Imports System
Imports System.ServiceModel

Namespace Remoting
''' <summary>
''' Represents the WCF contract for remoting the state manager.
''' </summary>
<ServiceContract(SessionMode:=SessionMode.Required, _
                 CallbackContract:=GetType(IStateManagerCallbacks), _
                 ProtectionLevel:=System.Net.Security.ProtectionLevel.None)> Public Interface IStateManager

#Region "Remoting Service Methods"
  ''' <summary>
  ''' Gets the port name used when establishing the serial port connection to the VELDANIA 2000A Amplifier.
  ''' </summary>
  ''' <value></value>
  ''' <returns>The port name of the serial port.</returns>
  ''' <remarks></remarks>
  <OperationContract()>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> Function GetCOMPort() As String

  ''' <summary>
  ''' Sets the port name used when establishing the serial port connection to the VELDANIA 2000A Amplifier.
  ''' </summary>
  ''' <param name="value">The port name of the serial port.</param>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SetCOMPort(ByVal value As String)

  ''' <summary>
  ''' Gets the state of the COM port.
  ''' </summary>
  ''' <returns>True if the COM port has been created; false, otherwise.</returns>
  ''' <remarks></remarks>
  <OperationContract()>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> Function GetCOMPortOpen() As Boolean


  ''' <summary>
  ''' Gets a determination if the serial port can be used for remote power on/off.
  ''' </summary>
  ''' <returns>True if remote power on and off can be used; false, otherwise.</returns>
  ''' <remarks></remarks>
  <OperationContract()>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> Function GetSupportsRemotePowerOn() As Boolean

  ''' <summary>
  ''' Returns the current state machine state of the amplifier.
  ''' </summary>
  ''' <returns>An IxroLix.Framework.Hardware.AmplifierState object.</returns>
  ''' <remarks></remarks>
  <OperationContract()>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> Function GetState() As AmplifierState

  ''' <summary>
  ''' Gets the UI state of the amplifier.
  ''' </summary>
  ''' <returns>The state of the IxroLix.Framework.Hardware.UIState object for the amplifier.</returns>
  ''' <remarks>On every change to a Transition this property should be checked to update enabled state of the menu.</remarks>
  <OperationContract()>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> Function GetUIState() As UIState

  ''' <summary>
  ''' Subscribes the client to events published by this service.
  ''' </summary>
  ''' <remarks>This call MUST be called before any other call to the service.</remarks>
  <OperationContract(IsOneWay:=True, IsInitiating:=True)> Sub SubscribeEvents()

  ''' <summary>
  ''' Unsubscribes the client from past subscribed events.
  ''' </summary>
  ''' <remarks>This call MUST be called before the service shuts down to cleanup callbacks.</remarks>
  <OperationContract(IsOneWay:=True, IsTerminating:=True)> Sub UnsubscribeEvents()

#Region "Physical UI Button State Methods"
  ''' <summary>
  ''' Toggles between operate and standby mode.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub OperateStandby()

  ''' <summary>Turns the system on or off.</summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub OnOff()

  ''' <summary>
  ''' Selects Antenna 0.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna0()

  ''' <summary>
  ''' Selects Antenna 1.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna1()

  ''' <summary>
  ''' Selects Antenna 2.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna2()

  ''' <summary>
  ''' Selects Antenna 3.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna3()

  ''' <summary>
  ''' Selects Antenna 4.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna4()

  ''' <summary>
  ''' Selects Antenna 5.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna5()

  ''' <summary>
  ''' Selects Antenna 6.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna6()

  ''' <summary>
  ''' Selects Antenna 7.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna7()

  ''' <summary>
  ''' Selects Antenna 8.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna8()

  ''' <summary>
  ''' Selects Antenna 9.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SelectAntenna9()
#End Region

  ''' <summary>
  ''' Establishes the connection to the VELDANIA 2000A amplifier.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub Connect()

  ''' <summary>
  ''' Breaks the connection with the VELDANIA 2000A amplifier.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub Disconnect()

  ''' <summary>
  ''' Starts the Measuring process, measures both A and B metrics with a delay between the measurement.
  ''' </summary>
  ''' <param name="MetricA">The first VELDANIA 2000A Amplifier MeasurementMetricType item to report on.</param>
  ''' <param name="MetricB">The second VELDANIA 2000A Amplifier MeasurementMetricType to report on.</param>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub StartMeasuring(ByVal MetricA As MeasurementMetricType, ByVal MetricB As MeasurementMetricType)

  ''' <summary>
  ''' Stops measuring metrics from the VELDANIA 2000A.
  ''' </summary>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub StopMeasuring()

  ''' <summary>
  ''' Sets the B metrict to the given value.
  ''' </summary>
  ''' <param name="Metric">The VELDANIA 2000A Amplifier MeasurementMetricType to be reported on.</param>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SetMetricB(ByVal Metric As MeasurementMetricType)

  ''' <summary>
  ''' Sets the A metrict to the given value.
  ''' </summary>
  ''' <param name="Metric">The VELDANIA 2000A Amplifier MeasurementMetricType to be reported on.</param>
  ''' <remarks></remarks>
  <OperationContract(IsOneWay:=True)> Sub SetMetricA(ByVal Metric As MeasurementMetricType)

  ''' <summary>
  ''' Sets the frequecny band of the amplifier.
  ''' </summary>
  ''' <param name="FrequencyHertz">The frequency to set the amplifier to.</param>
  ''' <remarks>This frequencyHertz will be rounded to the nearest band step size for the segemnt the value lays within</remarks>
  <OperationContract(IsOneWay:=True)> Sub SetFrequencyBand(ByVal FrequencyHertz As Integer)
#End Region

End Interface
End Namespace
