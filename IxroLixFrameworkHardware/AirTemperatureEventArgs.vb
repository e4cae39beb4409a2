Imports System

''' <summary>
''' Used to provide updates to the sample air intake temperature (in VELDANIA 2000A bars).
''' </summary>
''' <remarks></remarks>
Public Class AirTemperatureEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  Private m_Bars As Integer
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.AirTemperatureEventArgs class.
  ''' </summary>
  ''' <param name="bars">The air intake temperature value in VELDANIA 2000A Amplifier bars.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal bars As Integer)
    ' The value is a bar count from the amplifier display, not degrees.
    m_Bars = bars
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The air intake temperature value (in bars).
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Bars() As Integer
    Get
      Return m_Bars
    End Get
    Set(ByVal value As Integer)
      m_Bars = value
    End Set
  End Property
#End Region

End Class
