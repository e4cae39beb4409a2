' Carries a motor position and a light-or-dark sensor reading as event data; both are set at
' construction and stay writable through their properties, so a handler can change what later
' handlers see.
Imports System

Public Enum MotorSensorState
  Light
  Dark
End Enum

Public Class MotorPositionEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  Private m_Sensor As MotorSensorState
  Private m_Position As Integer
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Position comes first here, the reverse of the field and property order.
  ''' </summary>
  Public Sub New(ByVal Position As Integer, ByVal Sensor As MotorSensorState)
    m_Position = Position
    m_Sensor = Sensor
  End Sub
#End Region

#Region "Events Data"

  Public Property Sensor() As MotorSensorState
    Get
      Return m_Sensor
    End Get
    Set(ByVal value As MotorSensorState)
      m_Sensor = value
    End Set
  End Property

  Public Property Position() As Integer
    Get
      Return m_Position
    End Get
    Set(ByVal value As Integer)
      m_Position = value
    End Set
  End Property
#End Region

End Class
