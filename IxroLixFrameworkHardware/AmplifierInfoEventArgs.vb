Imports System

''' <summary>
'''  Used when the hardware has responded to the request for information about the amplifier hardware
''' </summary>
''' <remarks></remarks>
Public Class AmplifierInfoEventArgs
  Inherits EventArgs

#Region "Private Member Variables"
  ''' <summary>
  ''' Serials and licence status are strings, so leading zeros and letters survive; nothing parses
  ''' or validates them.
  ''' </summary>
  Private m_AmplifierSerial As String
  Private m_RCUSerial As String
  Private m_FrontTubeSerial As String
  Private m_RearTubeSerial As String
  ''' <summary>
  ''' Spelt Licence throughout. The public property carries a CA1704 suppression for that
  ''' spelling, so a rename must change callers too.
  ''' </summary>
  Private m_LicenceStatus As String
  ''' <summary>
  ''' Whole seconds held in an Integer; for example, 3725 is 1 h 2 min 5 s. The type holds up to
  ''' 2147483647 s, about 68 years.
  ''' </summary>
  Private m_PowerOnTimeSeconds As Integer
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Initializes a new instance of the IxroLix.Framework.Hardware.AmplifierInfoEventArgs class.
  ''' </summary>
  ''' <param name="AmplifierSerial">The serial number of the amplifier.</param>
  ''' <param name="RCUSerial">The serial number of the RF Control Unit.</param>
  ''' <param name="FrontTubeSerial">The serial number of the RF front tube.</param>
  ''' <param name="RearTubeSerial">The serial number of the rear tube.</param>
  ''' <param name="LicenceStatus">The status of the software options license.</param>
  ''' <param name="PowerOnTimeSeconds">The number of seconds since the machine was last changed from off to on.</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal AmplifierSerial As String, ByVal RCUSerial As String, ByVal FrontTubeSerial As String, ByVal RearTubeSerial As String, ByVal LicenceStatus As String, ByVal PowerOnTimeSeconds As Integer)
    ' Five string arguments come in a row, so swapping two, such as the front and rear tube
    ' serials, compiles but mislabels the data. Keep the declared order.
    m_AmplifierSerial = AmplifierSerial
    m_RCUSerial = RCUSerial
    m_FrontTubeSerial = FrontTubeSerial
    m_RearTubeSerial = RearTubeSerial
    m_LicenceStatus = LicenceStatus
    m_PowerOnTimeSeconds = PowerOnTimeSeconds
  End Sub
#End Region

#Region "Events Data"
  ''' <summary>
  ''' The serial number of the amplifier.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property AmplifierSerial() As String
    Get
      Return m_AmplifierSerial
    End Get
    Set(ByVal value As String)
      ' Setters are public, so a handler can change what later handlers of the same event read.
      m_AmplifierSerial = value
    End Set
  End Property

  ''' <summary>
  ''' The serial number of the RF Control Unit.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property RCUSerial() As String
    Get
      Return m_RCUSerial
    End Get
    Set(ByVal value As String)
      m_RCUSerial = value
    End Set
  End Property

  ''' <summary>
  ''' The serial number of the front RF tube.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property FrontTubeSerial() As String
    Get
      Return m_FrontTubeSerial
    End Get
    Set(ByVal value As String)
      m_FrontTubeSerial = value
    End Set
  End Property

  ''' <summary>
  ''' The serial number of the rear RF tube.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property RearTubeSerial() As String
    Get
      Return m_RearTubeSerial
    End Get
    Set(ByVal value As String)
      m_RearTubeSerial = value
    End Set
  End Property

  ''' <summary>
  ''' The status of the software options licence.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1704:IdentifiersShouldBeSpelledCorrectly", MessageId:="Licence")> _
  Public Property LicenceStatus() As String
    Get
      Return m_LicenceStatus
    End Get
    Set(ByVal value As String)
      m_LicenceStatus = value
    End Set
  End Property

  ''' <summary>
  ''' The number of seconds since the machine was last changed from off to on.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PowerOnTimeSeconds() As Integer
    Get
      Return m_PowerOnTimeSeconds
    End Get
    Set(ByVal value As Integer)
      m_PowerOnTimeSeconds = value
    End Set
  End Property
#End Region

End Class
