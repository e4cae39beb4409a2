Imports System

''' <summary>
''' Used to provide updates on the status of the LEDs on the Amplifier Front Panel display.
''' </summary>
''' <remarks></remarks>
Public Class LEDStatusEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  ''' <summary>
  ''' These Off initialisers never show through, because the only constructor assigns all six
  ''' fields.
  ''' </summary>
  Private m_ProtectionLED As LedStatus = LedStatus.Off
  Private m_HeaterLED As LedStatus = LedStatus.Off
  Private m_StandbyLED As LedStatus = LedStatus.Off
  Private m_OperateLED As LedStatus = LedStatus.Off
  Private m_DriveLED As LedStatus = LedStatus.Off
  Private m_PlateLED As LedStatus = LedStatus.Off
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.LEDStatusEventArgs class.
  ''' </summary>
  ''' <param name="ProtectionLED">The state of the Protection LED.</param>
  ''' <param name="HeaterLED">The state of the Heater LED.</param>
  ''' <param name="StandbyLED">The state of the Standby LED.</param>
  ''' <param name="OperateLED">The state of the Operate LED.</param>
  ''' <param name="DriveLED">The state of the Drive LED.</param>
  ''' <param name="PlateLED">The state of the Plate LED.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal ProtectionLED As LedStatus, ByVal HeaterLED As LedStatus, ByVal StandbyLED As LedStatus, ByVal OperateLED As LedStatus, ByVal DriveLED As LedStatus, ByVal PlateLED As LedStatus)
    ' All six arguments share the type LedStatus, so a swapped pair, such as Drive and Plate,
    ' compiles and silently reports the wrong LED. Keep call sites in the order Protection,
    ' Heater, Standby, Operate, Drive, Plate.
    m_ProtectionLED = ProtectionLED
    m_HeaterLED = HeaterLED
    m_StandbyLED = StandbyLED
    m_OperateLED = OperateLED
    m_DriveLED = DriveLED
    m_PlateLED = PlateLED
  End Sub
#End Region

#Region "Events Data"

  ''' <summary>
  ''' The state of the Protection LED.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property ProtectionLED() As LedStatus
    Get
      ' LedStatus has three states, not two, so a check against On alone treats Blinking the
      ' same as Off.
      Return m_ProtectionLED
    End Get
    Set(ByVal value As LedStatus)
      ' Setters are public, so a handler can change a value that later handlers of the same
      ' event will read.
      m_ProtectionLED = value
    End Set
  End Property

  ''' <summary>
  ''' The state of the Heater LED.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property HeaterLED() As LedStatus
    Get
      Return m_HeaterLED
    End Get
    Set(ByVal value As LedStatus)
      m_HeaterLED = value
    End Set
  End Property

  ''' <summary>
  ''' The state of the Standby LED.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property StandbyLED() As LedStatus
    Get
      Return m_StandbyLED
    End Get
    Set(ByVal value As LedStatus)
      m_StandbyLED = value
    End Set
  End Property

  ''' <summary>
  ''' The state of the Operate LED.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property OperateLED() As LedStatus
    Get
      Return m_OperateLED
    End Get
    Set(ByVal value As LedStatus)
      m_OperateLED = value
    End Set
  End Property

  ''' <summary>
  ''' The state of the Drive LED.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property DriveLED() As LedStatus
    Get
      Return m_DriveLED
    End Get
    Set(ByVal value As LedStatus)
      m_DriveLED = value
    End Set
  End Property

  ''' <summary>
  ''' The state of the Plate LED.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PlateLED() As LedStatus
    Get
      Return m_PlateLED
    End Get
    Set(ByVal value As LedStatus)
      m_PlateLED = value
    End Set
  End Property
#End Region

End Class
