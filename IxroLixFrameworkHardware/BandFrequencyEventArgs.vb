Imports System

''' <summary>
''' Used when the frequency band has been changed.
''' </summary>
''' <remarks></remarks>
Public Class BandFrequencyEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  ''' <summary>
  ''' Can be Nothing when taken from GetSegmentFromFrequency for a frequency outside 1750 to 30000
  ''' kHz, so handlers must check before use.
  ''' </summary>
  Private m_Segment As BandSegment
  Private m_AntennaNumber As Integer
  Private m_USRMode As Boolean
  ''' <summary>
  ''' FrequencyBand has no zero member, so an unset Band (value 0) names no band.
  ''' </summary>
  Private m_Band As FrequencyBand
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.BandFrequencyEventArgs class.
  ''' </summary>
  ''' <param name="Segment">The segment map id of the frequency. ie to which VELDANIA 2000A band segment does the frequency lay within</param>
  ''' <param name="AntennaNumber">The antenna that has been changed.</param>
  ''' <param name="USRMode">True if the set band change indicates Universal Receiver Mode is on.</param>
  ''' <param name="Band">The band that has changed.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal Segment As BandSegment, ByVal AntennaNumber As Integer, ByVal USRMode As Boolean, ByVal Band As FrequencyBand)
    ' Segment is stored by reference. If it came from the BandSegment table, changing its
    ' frequencies through this event alters later lookups for all callers.
    m_Segment = Segment
    ' AntennaNumber is stored unchecked; the UI state and the service expose antennas 0 to 9.
    m_AntennaNumber = AntennaNumber
    m_USRMode = USRMode
    m_Band = Band
  End Sub
#End Region

#Region "Events Data"

  ''' <summary>
  ''' The Segment Map Id of the frequency changed
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Segment() As BandSegment
    Get
      Return m_Segment
    End Get
    Set(ByVal value As BandSegment)
      m_Segment = value
    End Set
  End Property
  ''' <summary>
  ''' The antenna that has been changed.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property AntennaNumber() As Integer
    Get
      Return m_AntennaNumber
    End Get
    Set(ByVal value As Integer)
      m_AntennaNumber = value
    End Set
  End Property
  ''' <summary>
  ''' True if the set band change indicates Universal Receiver Mode is on.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property USRMode() As Boolean
    Get
      Return m_USRMode
    End Get
    Set(ByVal value As Boolean)
      m_USRMode = value
    End Set
  End Property

  ''' <summary>
  ''' The band that has changed.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Band() As FrequencyBand
    Get
      Return m_Band
    End Get
    Set(ByVal value As FrequencyBand)
      m_Band = value
    End Set
  End Property
#End Region

End Class
