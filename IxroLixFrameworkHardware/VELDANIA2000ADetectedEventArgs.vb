Imports System

''' <summary>
''' Used when an VELDANIA 2000A amplifier has been detected on the network.
''' </summary>
''' <remarks></remarks>
Public Class VELDANIA2000ADetectedEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  ''' <summary>
  ''' The address is kept exactly as passed. Constants places amplifiers at 64 to 79, but nothing
  ''' here enforces that range.
  ''' </summary>
  Private m_VELDANIA2000Address As Integer
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.VELDANIA2000ADetectedEventArgs class.
  ''' </summary>
  ''' <param name="VELDANIA2000Address">The address of the VELDANIA 2000A Amplifier that has been detected.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal VELDANIA2000Address As Integer)
    m_VELDANIA2000Address = VELDANIA2000Address
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The address of the VELDANIA 2000A Amplifier that has been detected.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property VELDANIA2000Address() As Integer
    Get
      Return m_VELDANIA2000Address
    End Get
    Set(ByVal value As Integer)
      ' Handlers share one instance, so a value set here is seen by every handler that runs
      ' afterwards.
      m_VELDANIA2000Address = value
    End Set
  End Property
#End Region

End Class
